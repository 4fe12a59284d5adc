' Stand-in for Newtonica.Utility.ShellContextMenu: registers an Explorer context-menu entry in the
' registry, as on Windows (Mono keeps a registry of its own).
Namespace Newtonica.Utility

    Public Class ShellContextMenu
        Public Enum ContextMenuFor
            All_Files
        End Enum

        Private ReadOnly verbo As String

        Public Sub New(ByVal verb As String)
            verbo = verb
        End Sub

        ' For All_Files the entry goes under "*"; the extension names the file type it is meant for.
        Public Sub SetContextMenuItem(ByVal target As ContextMenuFor, ByVal text As String, ByVal command As String, ByVal extension As String)
            Using chave As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Classes\*\shell\" & verbo)
                chave.SetValue("", text)
                chave.SetValue("Extension", extension)
                chave.CreateSubKey("command").SetValue("", command)
            End Using
        End Sub
    End Class

End Namespace
