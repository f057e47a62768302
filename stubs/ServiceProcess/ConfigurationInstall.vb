' Stand-in for System.Configuration.Install where Windows is missing: the installer pieces the service installers use.
Imports System.Collections.Specialized
Imports System.IO

Namespace Global.System.Configuration.Install

    Public Class InstallContext

        Private ReadOnly __strLogFilePath As String
        Private ReadOnly __objParameters As New StringDictionary

        ''' <summary>
        ''' The command line's /name=value arguments become Parameters; messages go to the log file
        ''' when one is given.
        ''' </summary>
        Public Sub New(ByVal logFilePath As String, ByVal commandLine() As String)
            __strLogFilePath = logFilePath
            If commandLine Is Nothing Then Return
            For Each strArgument As String In commandLine
                Dim intEquals As Integer = strArgument.IndexOf("="c)
                If intEquals > 0 Then __objParameters(strArgument.Substring(0, intEquals).TrimStart("/"c, "-"c)) = strArgument.Substring(intEquals + 1)
            Next
        End Sub

        Public ReadOnly Property Parameters As StringDictionary
            Get
                Return __objParameters
            End Get
        End Property

        Public Sub LogMessage(ByVal message As String)
            If Not String.IsNullOrEmpty(__strLogFilePath) Then File.AppendAllText(__strLogFilePath, message & Environment.NewLine)
        End Sub

    End Class

    Public Class Installer

        Public Property Context As InstallContext
        Public Property Parent As Installer

        ''' <summary>
        ''' This body is empty here. The .NET Installer also runs each installer in its Installers
        ''' collection.
        ''' </summary>
        Public Overridable Sub Install(ByVal stateSaver As IDictionary)
        End Sub

        Public Overridable Sub Commit(ByVal savedState As IDictionary)
        End Sub

        Public Overridable Sub Uninstall(ByVal savedState As IDictionary)
        End Sub

    End Class

    Public Class AssemblyInstaller
        Inherits Installer
    End Class

End Namespace
