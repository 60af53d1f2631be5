' Stand-in for the DirListBox of the VB6 compatibility library, which is not to be had here: the
' subfolders of Path, with ".." as the way up. Double-clicking an entry opens it.
Namespace Microsoft.VisualBasic.Compatibility.VB6
    Public Class DirListBox
        Inherits ListBox

        Private CurrentPath As String

        ''' <summary>
        ''' Setting it lists the folder's subfolders and raises SelectedIndexChanged, so the form
        ''' can store the new Path.
        ''' </summary>
        Public Property Path() As String
            Get
                Return CurrentPath
            End Get
            Set(ByVal Value As String)
                CurrentPath = Value
                Items.Clear()
                If Not Directory.GetParent(Value) Is Nothing Then Items.Add("..")
                Dim Folders() As String = Directory.GetDirectories(Value)
                Array.Sort(Folders)
                For Each Folder As String In Folders
                    Items.Add(IO.Path.GetFileName(Folder))
                Next
                OnSelectedIndexChanged(EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            If SelectedItem Is Nothing Then Exit Sub
            If CStr(SelectedItem) = ".." Then
                Path = Directory.GetParent(CurrentPath).FullName
            Else
                Path = IO.Path.Combine(CurrentPath, CStr(SelectedItem))
            End If
        End Sub
    End Class
End Namespace
