<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Joins Module1, Form1 and Form2 as Main does, but shows Form1 without blocking, and makes the
''' folders that the tests work on.
''' </summary>
Public Class ProgramTest
    Implements IDisposable

    Public Sub New()
        CurrentRenameSettings = New RenameSettings
        NewForm = New Form1
        NewCharSetForm = New Form2
        NewForm.Show()
    End Sub

    Private ReadOnly Folders As New List(Of String)

    Public Sub Dispose() Implements IDisposable.Dispose
        NewForm.Close()
        NewCharSetForm.Dispose()
        For Each Folder As String In Folders
            Directory.Delete(Folder, True)
        Next
    End Sub

    ''' <summary>
    ''' A new temporary folder holding the given files; a name ending in "/" is made a folder.
    ''' </summary>
    Protected Function MakeFolder(ByVal ParamArray Entries() As String) As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Folder)
        Folders.Add(Folder)
        For Each Entry As String In Entries
            If Entry.EndsWith("/") Then
                Directory.CreateDirectory(Path.Combine(Folder, Entry))
            Else
                File.WriteAllText(Path.Combine(Folder, Entry), "")
            End If
        Next
        Return Folder
    End Function

    ''' <summary>
    ''' Every entry under Folder, as sorted paths relative to it.
    ''' </summary>
    Protected Shared Function Names(ByVal Folder As String) As String()
        Dim Result = Directory.GetFileSystemEntries(Folder, "*", SearchOption.AllDirectories).Select(Function(Entry) Entry.Substring(Folder.Length + 1)).ToArray()
        Array.Sort(Result, StringComparer.Ordinal)
        Return Result
    End Function

    ''' <summary>
    ''' Opens Folder in the folder list and presses Start.
    ''' </summary>
    Protected Shared Sub PressStart(ByVal Folder As String)
        NewForm.DirListBox1.Path = Folder
        NewForm.Button1.PerformClick()
    End Sub

    ''' <summary>
    ''' Raises one of a control's protected events, as the user's key or mouse would.
    ''' </summary>
    Protected Shared Sub Raise(ByVal Target As Control, ByVal EventName As String, ByVal e As EventArgs)
        Target.GetType().GetMethod("On" & EventName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Target, {e})
    End Sub
End Class
