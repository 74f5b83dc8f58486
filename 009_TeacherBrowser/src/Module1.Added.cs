// SendMessageW here stands in for Windows' SendMessageW (user32), which Mono lacks.
using System;
using System.IO;
using System.Windows.Forms;

internal partial class Module1
{
    private const int WM_SETCURSOR = 0x20;

    /// <summary>
    /// Stands in for Windows' SendMessageW (user32), which Mono lacks, for the one message the
    /// program sends: WM_SETCURSOR makes the window of this process with that handle set its
    /// cursor. Any other message, or a handle of no window here, is let go. Returns 0.
    /// </summary>
    internal static int SendMessageW(int hWnd, int Msg, int wParam, int lParam)
    {
        Control w_window = Control.FromHandle(new IntPtr(hWnd));

        if (w_window != null && Msg == WM_SETCURSOR)
        {
            Cursor.Current = w_window.Cursor;
        }
        return 0;
    }

    /// <summary>
    /// The user's Favorites folder, where the favorites are kept as .url files. Where the system
    /// names none (Mono), it is the Favorites folder in the user's home, made when missing.
    /// </summary>
    internal static string GetFavoritesFolder()
    {
        string w_folder = Environment.GetFolderPath(Environment.SpecialFolder.Favorites);

        if (w_folder.Length == 0)
        {
            w_folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Favorites");
            Directory.CreateDirectory(w_folder);
        }
        return w_folder;
    }
}
