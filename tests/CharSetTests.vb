''' <summary>
''' Tests the character-set form Form2 as the rename run sees it, working on the NewForm,
''' NewCharSetForm and CurrentRenameSettings that ProgramTest makes fresh for each test. The checks
''' cover the allowed set shown in code form, switching the two lists between codes and characters,
''' and exclude mode, whose effect is checked by renaming real files in a temporary folder through
''' PressStart.
''' </summary>
Public Class CharSetTests
    Inherits ProgramTest

    ''' <summary>
    ''' The default allowed set as CharsToAscii writes it, each code or run of consecutive codes
    ''' followed by ";"; the same set appears below as characters.
    ''' </summary>
    Private Const DefaultCodes As String = "32-33;35-41;45-46;48-57;64-91;93-96;123;125-126;"

    <Fact>
    Public Sub FunnyCharsEditsTheSetThatStartUses()
        Dim ShownCodes As String = Nothing
        ' Runs on Application.Idle while the Button2 click is still going on; once NewCharSetForm
        ' is visible it records the shown codes, turns "45-46;" into "46;" so code 45, the hyphen,
        ' leaves the set, and closes the form with Button1.
        Dim EditWhenShown As EventHandler = Sub(sender, e)
                                                If NewCharSetForm.Visible Then
                                                    ShownCodes = NewCharSetForm.TextBox1.Text
                                                    NewCharSetForm.TextBox1.Text = Replace(ShownCodes, "45-46;", "46;")
                                                    NewCharSetForm.Button1.PerformClick()
                                                End If
                                            End Sub
        AddHandler Application.Idle, EditWhenShown
        NewForm.Button2.PerformClick()
        ' Application.Idle is shared by the whole thread, so the handler is removed at once so
        ' that it cannot fire again.
        RemoveHandler Application.Idle, EditWhenShown
        Assert.Equal(DefaultCodes, ShownCodes)

        ' With the hyphen gone from the allowed set, Start drops it, and "a-b.txt" becomes
        ' "Ab.txt".
        Dim Folder = MakeFolder("a-b.txt")
        PressStart(Folder)
        Assert.Equal({"Ab.txt"}, Names(Folder))
        Assert.True(NewCharSetForm.CheckBox1.Checked)
        Assert.Equal(Replace(DefaultCodes, "45-46;", "46;"), NewCharSetForm.TextBox1.Text)
    End Sub

    <Fact>
    Public Sub AsciiCodesTurnIntoCharactersAndBack()
        ' Unticking CheckBox1 runs AsciiToChars on both lists, and ticking it runs CharsToAscii:
        ' "+,-/" are codes 43, 44, 45 and 47, so they give "43-45;47;".
        NewCharSetForm.CheckBox1.Checked = False
        Assert.Equal(" !#$%&'()-.0123456789@ABCDEFGHIJKLMNOPQRSTUVWXYZ[]^_`{}~", CurrentRenameSettings.GoodCharSet.OnlyIncludeChars)
        Assert.Equal(",", NewCharSetForm.TextBox2.Text)
        NewCharSetForm.TextBox2.Text = "+,-/"
        NewCharSetForm.CheckBox1.Checked = True
        Assert.Equal(DefaultCodes, CurrentRenameSettings.GoodCharSet.OnlyIncludeChars)
        Assert.Equal("43-45;47;", NewCharSetForm.TextBox2.Text)
    End Sub

    <Fact>
    Public Sub ExcludeRemovesOnlyTheListedCharacters()
        ' Exclude mode leaves OnlyInclude False, so only code 45 in TextBox2 is removed: the
        ' hyphen goes and the comma stays.
        NewCharSetForm.RadioButton2.Checked = True
        NewCharSetForm.TextBox2.Text = "45;"
        Dim Folder = MakeFolder("a-b,c.txt")
        PressStart(Folder)
        Assert.Equal({"Ab,c.txt"}, Names(Folder))
        Assert.True(NewCharSetForm.RadioButton2.Checked)
        Assert.False(CurrentRenameSettings.GoodCharSet.OnlyInclude)
        Assert.Equal("45;", NewCharSetForm.TextBox2.Text)
    End Sub
End Class
