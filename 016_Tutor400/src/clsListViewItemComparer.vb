' Sorts ListView items by one column, flipping the list's sort direction each time a comparer is
' built and marking the sorted column's header with an icon. The constructor reads the ListView's
' current Sorting, inverts it, and stores that direction and the column index for Compare. Compare
' first orders content-library and playlist-root rows ahead of ordinary rows, then compares the
' column's subitem text as a string, date or decimal.
Option Strict Off
Option Explicit On

Imports System.Collections
Imports Microsoft.VisualBasic

Public Class clsListViewItemComparer
   Implements IComparer

   Enum ColumnObjectType
       TypeString = 0
       TypeInteger = 1
       TypeDateTime = 2
   End Enum

   Private col As Integer
   Private direction As SortOrder = SortOrder.Descending
   Private colObjectType As ColumnObjectType = ColumnObjectType.TypeString

   Public Sub New()
       MyBase.New()
   End Sub

   Public Sub New(column As Integer, lview As ListView)
       Me.New(column, lview, ColumnObjectType.TypeString)
   End Sub

   Public Sub New(column As Integer, lview As ListView, objectype As ColumnObjectType)
       MyBase.New()
       ' Header ImageIndex values below need an image list, so a shared one is attached when none
       ' is set.
       If lview.SmallImageList Is Nothing Then
           lview.SmallImageList = modMain.BRAND.ilstListViewIcons
       End If

       colObjectType = objectype
       lview.Parent.SuspendLayout()
       ' Clearing every header's icon leaves the arrow only on the column being sorted.
       For Each ch As ColumnHeader In lview.Columns
           ch.ImageIndex = -1
       Next
       ' Toggles the order: Ascending becomes Descending with image 0, while Descending or None
       ' becomes Ascending with image 1, so the first sort of an unsorted list is ascending.
       Select Case lview.Sorting
           Case SortOrder.Ascending
               lview.Sorting = SortOrder.Descending
               lview.Columns(column).ImageIndex = 0
           Case SortOrder.Descending, SortOrder.None
               lview.Sorting = SortOrder.Ascending
               lview.Columns(column).ImageIndex = 1
       End Select
       direction = lview.Sorting
       col = column
       lview.Parent.ResumeLayout()
   End Sub

   Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
       ' A Nothing argument skips all comparison and returns 0, so the two items count as equal.
       If x IsNot Nothing AndAlso y IsNot Nothing Then
           Dim item1 As ListViewItem = DirectCast(x, ListViewItem)
           Dim item2 As ListViewItem = DirectCast(y, ListViewItem)
           ' A column index beyond an item's subitems raises ArgumentOutOfRangeException, which is
           ' caught, leaving the result 0.
           Try
               Dim P1 As frmSessionFiles.ContentLibraryListViewItem = TryCast(item1, frmSessionFiles.ContentLibraryListViewItem)
               Dim P2 As frmSessionFiles.ContentLibraryListViewItem = TryCast(item2, frmSessionFiles.ContentLibraryListViewItem)
               If P1 IsNot Nothing And P2 IsNot Nothing Then
                   ' A content-library row placed against a playlist-root row sorts after it.
                   If P1.IsContentLibrary And P2.IsPlaylistRoot Then
                       Return Int32.MaxValue
                   ElseIf P1.IsPlaylistRoot And P2.IsContentLibrary Then
                       Return Int32.MinValue
                   ElseIf (P1.IsContentLibrary Or P1.IsPlaylistRoot) And Not (P2.IsContentLibrary Or P2.IsPlaylistRoot) Then
                       Return Int32.MinValue
                   ElseIf (P2.IsContentLibrary Or P2.IsPlaylistRoot) And Not (P1.IsContentLibrary Or P1.IsPlaylistRoot) Then
                       Return Int32.MaxValue
                   End If
               End If
               Select Case colObjectType
                   Case ColumnObjectType.TypeDateTime
                       ' Text that DateTime.Parse cannot read throws FormatException, which the
                       ' catch below does not handle.
                       Dim rt As DateTime = DateTime.Parse(item1.SubItems(col).Text)
                       Dim rt2 As DateTime = DateTime.Parse(item2.SubItems(col).Text)
                       If direction = SortOrder.Ascending Then
                           Return DateTime.Compare(rt, rt2)
                       Else
                           Return (0 - DateTime.Compare(rt, rt2))
                       End If
                   Case ColumnObjectType.TypeString
                       If direction = SortOrder.Ascending Then
                           Return String.Compare(item1.SubItems(col).Text, item2.SubItems(col).Text)
                       Else
                           Return (0 - String.Compare(item1.SubItems(col).Text, item2.SubItems(col).Text))
                       End If
                   Case ColumnObjectType.TypeInteger
                       If direction = SortOrder.Ascending Then
                           ' Numeric comparison puts "9" before "10", whereas string comparison
                           ' would put "10" first.
                           Return Decimal.Compare(CDec(item1.SubItems(col).Text), CDec(item2.SubItems(col).Text))
                       Else
                           Return (0 - (Decimal.Compare(CDec(item1.SubItems(col).Text), CDec(item2.SubItems(col).Text))))
                       End If
               End Select

           Catch ex As ArgumentOutOfRangeException
           End Try

       End If

   End Function
End Class
