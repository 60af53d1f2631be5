''' <summary>
''' Checks Form1 by changing its controls as a user would and then reading both the controls and
''' CurrentRenameSettings, which the tests expect to stay in step. Each test starts from the fresh
''' forms that ProgramTest builds. Events that have no public trigger, such as KeyPress, DoubleClick
''' and a hand-raised SelectedIndexChanged, go through ProgramTest.Raise. Folder changes are checked
''' on real temporary folders.
''' </summary>
Public Class FormTests
    Inherits ProgramTest

    <Fact>
    Public Sub MainOpensForm1WithTheDefaults()
        ' The constructor's form is closed first so that Main shows its own NewForm, and the Idle
        ' handler closes that form as soon as it is visible so that the test can go past Main.
        NewForm.Close()
        Dim CloseWhenShown As EventHandler = Sub(sender, e) If NewForm.Visible Then NewForm.Close()
        AddHandler Application.Idle, CloseWhenShown
        Main(New String() {})
        RemoveHandler Application.Idle, CloseWhenShown

        ' StartsWith takes the prefix first, so the selected drive root must begin the
        ' executable's path; DriveListBox's Drive setter picks the longest root that a path starts
        ' with.
        Assert.StartsWith(NewForm.DriveListBox1.Drive, Application.ExecutablePath)
        Assert.Equal(NewForm.DriveListBox1.Drive, NewForm.DirListBox1.Path)
        Assert.Equal(NewForm.DirListBox1.Path, CurrentRenameSettings.Path)
        Assert.Equal("All Files", NewForm.ComboBox1.Text)
        Assert.Equal("42", NewForm.TextBox1.Text)
        ' Index 1 of ComboBox2 goes with ChangeCase 1 in the settings, as the default-config test
        ' also checks.
        Assert.Equal(1, NewForm.ComboBox2.SelectedIndex)
        Assert.True(NewForm.CheckBox10.Checked And NewForm.CheckBox1.Checked And NewForm.Button2.Enabled)
        With CurrentRenameSettings
            Assert.Equal(42, .MaxLengthOfFileName)
            Assert.Equal(1, .AffectedFiles)
            Assert.True(.ChangeBracket And .ChangeUnderscore And .EndParentheses And .EndNumbers And .RemoveDoubleSpace And .RemoveFunnyChars)
            Assert.Equal("32-33;35-41;45-46;48-57;64-91;93-96;123;125-126;", NewCharSetForm.TextBox1.Text)
        End With
    End Sub

    <Fact>
    Public Sub PickingADriveAndOpeningAFolderChoosesWhatStartWorksOn()
        ' Setting Drive to the folder selects the root it lies on, and raising
        ' SelectedIndexChanged by hand must move both the folder list and the settings to that
        ' root.
        Dim Folder = MakeFolder("pick_me/", "pick_me/a_b.txt")
        NewForm.DirListBox1.Path = Folder
        NewForm.DriveListBox1.Drive = Folder
        Raise(NewForm.DriveListBox1, "SelectedIndexChanged", EventArgs.Empty)
        Assert.Equal(NewForm.DriveListBox1.Drive, CurrentRenameSettings.Drive)
        Assert.Equal(NewForm.DriveListBox1.Drive, NewForm.DirListBox1.Path)
        Assert.Equal(NewForm.DriveListBox1.Drive, CurrentRenameSettings.Path)

        ' Double-clicking "pick_me" sets Path to Folder combined with "pick_me", so Start works
        ' inside it: "a_b.txt" becomes "A B.txt" while "pick_me" itself, which lies outside the
        ' chosen folder, keeps its name.
        NewForm.DirListBox1.Path = Folder
        NewForm.DirListBox1.SelectedItem = "pick_me"
        Raise(NewForm.DirListBox1, "DoubleClick", EventArgs.Empty)
        Assert.Equal(Path.Combine(Folder, "pick_me"), CurrentRenameSettings.Path)
        NewForm.Button1.PerformClick()
        Assert.Equal({"pick_me", "pick_me/A B.txt"}, Names(Folder))

        ' The ".." entry goes up through Directory.GetParent, back to Folder.
        NewForm.DirListBox1.SelectedItem = ".."
        Raise(NewForm.DirListBox1, "DoubleClick", EventArgs.Empty)
        Assert.Equal(Folder, CurrentRenameSettings.Path)
    End Sub

    <Fact>
    Public Sub MaximumLengthTakesDigitsAndZeroDropsTheLengthRules()
        ' KeyPress marks the letter handled and leaves the digit, so typed letters never reach the
        ' box; Paste skips KeyPress, so at the end "abc" must leave the stored length at 30.
        Dim Letter As New KeyPressEventArgs("a"c), Digit As New KeyPressEventArgs("7"c)
        Raise(NewForm.TextBox1, "KeyPress", Letter)
        Raise(NewForm.TextBox1, "KeyPress", Digit)
        Assert.True(Letter.Handled)
        Assert.False(Digit.Handled)

        ' A limit of 0 removes the "Files that are too long" choice, so the selection at index 2
        ' ends at AffectedFiles 0, and CheckBox8 is cleared and disabled along with
        ' IfLongRemoveSpaces.
        NewForm.ComboBox1.SelectedIndex = 2
        NewForm.CheckBox8.Checked = True
        NewForm.TextBox1.Text = "0"
        Assert.DoesNotContain("Files that are too long", NewForm.ComboBox1.Items.Cast(Of String))
        Assert.Equal(0, CurrentRenameSettings.AffectedFiles)
        Assert.False(NewForm.CheckBox8.Enabled Or CurrentRenameSettings.IfLongRemoveSpaces)
        Assert.Equal(0, CurrentRenameSettings.MaxLengthOfFileName)

        NewForm.TextBox1.Text = "30"
        Assert.Contains("Files that are too long", NewForm.ComboBox1.Items.Cast(Of String))
        Assert.True(NewForm.CheckBox8.Enabled)
        Assert.Equal(30, CurrentRenameSettings.MaxLengthOfFileName)

        NewForm.TextBox1.Paste("abc")
        Assert.Equal(30, CurrentRenameSettings.MaxLengthOfFileName)
    End Sub

    <Fact>
    Public Sub NoFilesClearsAndDisablesEveryRule()
        ' Index 0 means that no files are affected: every rule box, the default-on ones included,
        ' is cleared and disabled, and ComboBox2 shows "No Change", which the settings hold as
        ' ChangeCase 5.
        NewForm.ComboBox1.SelectedIndex = 0
        For Each Rule As CheckBox In {NewForm.CheckBox1, NewForm.CheckBox2, NewForm.CheckBox3, NewForm.CheckBox4, NewForm.CheckBox5, NewForm.CheckBox6, NewForm.CheckBox7, NewForm.CheckBox9}
            Assert.False(Rule.Checked Or Rule.Enabled, Rule.Name)
        Next
        Assert.False(NewForm.ComboBox2.Enabled)
        Assert.Equal("No Change", NewForm.ComboBox2.Text)
        With CurrentRenameSettings
            Assert.Equal(0, .AffectedFiles)
            Assert.Equal(5, .ChangeCase)
            Assert.False(.ChangeBracket Or .ChangeUnderscore Or .EndParentheses Or .RemoveDoubleSpace Or .RemoveFunnyChars)
        End With

        ' Back at index 1, CheckBox5 alone keeps CheckBox3 and CheckBox4 disabled, while CheckBox9
        ' is enabled because index 0 cleared CheckBox6.
        NewForm.CheckBox5.Checked = True
        NewForm.ComboBox1.SelectedIndex = 1
        Assert.True(NewForm.CheckBox1.Enabled And NewForm.CheckBox9.Enabled And NewForm.ComboBox2.Enabled)
        Assert.False(NewForm.CheckBox3.Enabled Or NewForm.CheckBox4.Enabled)
    End Sub

    <Fact>
    Public Sub RulesLockOutTheirPartners()
        ' CheckBox5 and CheckBox6 are ticked by default, and they keep CheckBox3, CheckBox4 and
        ' CheckBox9 disabled.
        Assert.False(NewForm.CheckBox3.Enabled Or NewForm.CheckBox4.Enabled Or NewForm.CheckBox9.Enabled)
        NewForm.CheckBox5.Checked = False
        NewForm.CheckBox6.Checked = False
        Assert.True(NewForm.CheckBox3.Enabled And NewForm.CheckBox4.Enabled And NewForm.CheckBox9.Enabled)

        ' Ticking the partners again must untick CheckBox3 and CheckBox9 and clear EndBracket and
        ' RemoveDoubleUnderscore.
        NewForm.CheckBox3.Checked = True
        NewForm.CheckBox9.Checked = True
        NewForm.CheckBox5.Checked = True
        NewForm.CheckBox6.Checked = True
        Assert.False(NewForm.CheckBox3.Checked Or NewForm.CheckBox9.Checked)
        Assert.False(CurrentRenameSettings.EndBracket Or CurrentRenameSettings.RemoveDoubleUnderscore)

        NewForm.CheckBox1.Checked = False
        Assert.False(NewForm.Button2.Enabled)
    End Sub

    <Fact>
    Public Sub DefaultConfigRestoresTheSettingsAndKeepsTheFolder()
        ' Every control is moved off its default and the character set is narrowed; Button3 must
        ' restore all of them yet keep the chosen folder in both the list and the settings.
        Dim Folder = MakeFolder()
        NewForm.DirListBox1.Path = Folder
        NewForm.TextBox1.Text = "0"
        NewForm.ComboBox2.SelectedIndex = 3
        NewForm.CheckBox10.Checked = False
        NewForm.CheckBox5.Checked = False
        NewCharSetForm.TextBox1.Text = "65-90;"

        NewForm.Button3.PerformClick()
        Assert.Equal(Folder, NewForm.DirListBox1.Path)
        Assert.Equal(Folder, CurrentRenameSettings.Path)
        Assert.Equal("42", NewForm.TextBox1.Text)
        Assert.Contains("Files that are too long", NewForm.ComboBox1.Items.Cast(Of String))
        Assert.True(NewForm.CheckBox8.Enabled And NewForm.CheckBox10.Checked And NewForm.CheckBox5.Checked)
        Assert.Equal(1, NewForm.ComboBox2.SelectedIndex)
        With CurrentRenameSettings
            Assert.Equal(42, .MaxLengthOfFileName)
            Assert.Equal(1, .ChangeCase)
            Assert.True(.EndNumbers And .ChangeBracket)
            Assert.Equal("32-33;35-41;45-46;48-57;64-91;93-96;123;125-126;", .GoodCharSet.OnlyIncludeChars)
        End With
    End Sub
End Class
