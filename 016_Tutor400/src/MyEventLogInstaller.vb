Imports System.Configuration.Install
Imports System.ComponentModel
Imports System.Diagnostics

''' <summary>
''' RunInstaller(True) lets installer tools run this class, registering the brand's application name
''' as an event source in the Application log.
''' </summary>
<RunInstaller(True)> Public Class MyEventLogInstaller
    Inherits Installer

    ' Declare private members for EventLogInstaller.
    Private m_EventLogInstaller As EventLogInstaller

    ' Implement the class constructor.
    Public Sub New()

        ' Instantiate m_EventLogInstaller.
        m_EventLogInstaller = New EventLogInstaller()

        ' Set the Source of the event log, to be created.
        m_EventLogInstaller.Source = BRAND.THISAPPLICATION_NAME

        ' Set the event log that the source writes to.
        m_EventLogInstaller.Log = "Application"

        ' Add m_EventLogInstaller to the Installers collection. 
        Installers.Add(m_EventLogInstaller)

    End Sub

End Class
