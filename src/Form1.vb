''' <summary>
''' Serves as the rename tool's main window. Each control's event handler copies its value into the
''' shared CurrentRenameSettings as soon as it changes, so the settings always match the screen and
''' no read-back step is needed before a run. The drive list feeds the directory list, which sets
''' the target folder. Some options switch dependent options off and disable them. Button1 runs
''' RenameFiles three times over the chosen folder, between SaveOffCharSet and RestoreCharSet.
''' TextBox1's length limit adds or removes a remembered ComboBox1 entry.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' The drive list's change handler is attached with AddHandler here rather than a Handles
    ''' clause, after InitializeComponent has created the controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler DriveListBox1.SelectedIndexChanged, AddressOf DriveListBox1_SelectedIndexChanged
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DriveListBox1.Drive = Application.ExecutablePath
        DirListBox1.Path = DriveListBox1.Drive
        ' Keeps the text of ComboBox1's last item so TextBox1_TextChanged can remove and re-add
        ' that same entry. This assumes the length-based choice is last at load. An empty
        ' ComboBox1 would make the index -1 and fail.
        AffectedFilesByLengthHolder = CStr(ComboBox1.Items.Item(ComboBox1.Items.Count - 1))
        With CurrentRenameSettings
            .Drive = DriveListBox1.Drive
            .Path = DirListBox1.Path
        End With
        ' Runs after Drive and Path are stored, so the defaults apply on top of the starting
        ' folder.
        DefaultSettings()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim OldCursor As System.Windows.Forms.Cursor
        OldCursor = NewForm.Cursor
        NewForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' The character set is saved before the run and put back by RestoreCharSet after all three
        ' passes.
        SaveOffCharSet()
        If CurrentRenameSettings.GoodCharSet.Ascii = True Then
            NewCharSetForm.CheckBox1.Checked = False
        End If
        ' Each pass calls RenameFiles on the same folder, with a trailing backslash appended to
        ' the path.
        For i As Integer = 1 To 3
            RenameFiles(DirListBox1.Path & "\")
        Next
        RestoreCharSet()
        NewForm.CheckBox1.Checked = True
        NewForm.Cursor = OldCursor
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        DefaultSettings()
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyCode As Integer
        KeyCode = Asc(e.KeyChar)
        ' Lets through only digits (48 to 57), backspace (8) and Enter (13). For example, "a" is
        ' 97, which is above 57 and is neither 8 nor 13, so it is blocked.
        If ((KeyCode < 48) Or (KeyCode > 57)) And (KeyCode <> 8) And (KeyCode <> 13) Then
            e.Handled = True
        End If
    End Sub

    Private Sub DriveListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        CurrentRenameSettings.Drive = DriveListBox1.Drive
        DirListBox1.Path = DriveListBox1.Drive
    End Sub

    Private Sub DirListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DirListBox1.SelectedIndexChanged
        CurrentRenameSettings.Path = DirListBox1.Path
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' An empty box, or pasted text with other characters than digits, could make CDbl or CInt
        ' throw, so the previous length is kept until the box holds only digits.
        If TextBox1.Text = "" Or TextBox1.Text Like "*[!0-9]*" Then
            Exit Sub
        End If
        With CurrentRenameSettings
            ' "And" binds tighter than "Or", so the second test reads (old 0 And new not 0) Or
            ' (old = MaxFileLength And CheckBox8 disabled). Going from 64 to "0" takes the first
            ' branch. Going from 0 to "64" takes the second. Going from 64 to "80" takes neither
            ' and only stores the value.
            If (.MaxLengthOfFileName <> 0) And CDbl(TextBox1.Text) = 0 Then
                ' The selection moves to index 0 before the item it points at is removed.
                If (ComboBox1.SelectedItem = AffectedFilesByLengthHolder) Then
                    ComboBox1.SelectedIndex = 0
                End If
                ComboBox1.Items.Remove(AffectedFilesByLengthHolder)
                CheckBox8.Checked = False
                CheckBox8.Enabled = False
            ElseIf (.MaxLengthOfFileName = 0) And CDbl(TextBox1.Text) <> 0 Or (.MaxLengthOfFileName = MaxFileLength) And Not (CheckBox8.Enabled) Then
                ComboBox1.Items.Add(AffectedFilesByLengthHolder)
                CheckBox8.Enabled = True
            End If
            .MaxLengthOfFileName = CInt(TextBox1.Text)
        End With
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Index 0 clears and disables every option. Each Checked = False fires that box's handler,
        ' which updates the settings. CheckBox5's handler re-enables 3 and 4, but the lines below
        ' disable them again.
        If ComboBox1.SelectedIndex = 0 Then
            CheckBox5.Checked = False
            CheckBox3.Checked = False
            CheckBox4.Checked = False
            CheckBox2.Checked = False
            CheckBox6.Checked = False
            CheckBox9.Checked = False
            CheckBox7.Checked = False
            CheckBox1.Checked = False
            ComboBox2.SelectedIndex = 5
            CheckBox5.Enabled = False
            CheckBox3.Enabled = False
            CheckBox4.Enabled = False
            CheckBox2.Enabled = False
            CheckBox6.Enabled = False
            CheckBox9.Enabled = False
            CheckBox7.Enabled = False
            CheckBox1.Enabled = False
            ComboBox2.Enabled = False

        Else
            CheckBox5.Enabled = True
            CheckBox3.Enabled = True
            CheckBox4.Enabled = True
            CheckBox2.Enabled = True
            CheckBox6.Enabled = True
            CheckBox9.Enabled = True
            CheckBox7.Enabled = True
            CheckBox1.Enabled = True
            ComboBox2.Enabled = True
            ' After everything is re-enabled, the exclusions kept by the CheckBox5 and CheckBox6
            ' handlers are applied again.
            If CheckBox5.Checked = True Then
                CheckBox3.Enabled = False
                CheckBox4.Enabled = False
            End If
            If CheckBox6.Checked = True Then
                CheckBox9.Enabled = False
            End If
        End If
        ' The setting holds the index, not the text. The removable item is last, so adding or
        ' removing it never shifts the earlier indices.
        CurrentRenameSettings.AffectedFiles = ComboBox1.SelectedIndex
    End Sub

    Private Sub CheckBox5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckedChanged

        ' While CheckBox5 is on, CheckBox3 and CheckBox4 are kept unchecked and locked.
        If CheckBox5.Checked = True Then
            CheckBox3.Checked = False
            CheckBox4.Checked = False
            CheckBox3.Enabled = False
            CheckBox4.Enabled = False
        Else
            CheckBox3.Enabled = True
            CheckBox4.Enabled = True
        End If
        CurrentRenameSettings.ChangeBracket = CheckBox5.Checked
    End Sub

    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        CurrentRenameSettings.EndBracket = CheckBox3.Checked
    End Sub

    Private Sub CheckBox4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckedChanged
        CurrentRenameSettings.EndBrace = CheckBox4.Checked
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        CurrentRenameSettings.EndParentheses = CheckBox2.Checked
    End Sub

    Private Sub CheckBox6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckedChanged
        CurrentRenameSettings.ChangeUnderscore = CheckBox6.Checked
        ' CheckBox6 excludes CheckBox9 in the same way, and clearing 9 fires its handler to update
        ' RemoveDoubleUnderscore.
        If CheckBox6.Checked = True Then
            CheckBox9.Checked = False
            CheckBox9.Enabled = False
        Else
            CheckBox9.Enabled = True
        End If
    End Sub

    Private Sub CheckBox9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox9.CheckedChanged
        CurrentRenameSettings.RemoveDoubleUnderscore = CheckBox9.Checked
    End Sub

    Private Sub CheckBox7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox7.CheckedChanged
        CurrentRenameSettings.RemoveDoubleSpace = CheckBox7.Checked
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Button2, which opens the character-set dialog, is usable only while CheckBox1 is
        ' checked.
        If CheckBox1.Checked = True Then
            Button2.Enabled = True
        Else
            Button2.Enabled = False
        End If
        CurrentRenameSettings.RemoveFunnyChars = CheckBox1.Checked
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' ChangeCase stores ComboBox2's index, so the item order must match whatever reads it.
        CurrentRenameSettings.ChangeCase = ComboBox2.SelectedIndex
    End Sub

    Private Sub CheckBox8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox8.CheckedChanged
        CurrentRenameSettings.IfLongRemoveSpaces = CheckBox8.Checked
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The current character set is saved before the dialog can change it.
        SaveOffCharSet()
        NewCharSetForm.ShowDialog()
    End Sub

    Private Sub CheckBox10_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox10.CheckedChanged
        CurrentRenameSettings.EndNumbers = CheckBox10.Checked

    End Sub
End Class
