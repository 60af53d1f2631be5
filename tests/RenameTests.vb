''' <summary>
''' Presses Start on temporary folders of sample files and compares the names that the file system
''' holds afterwards. The cases are the default rules, the file choice, upper case, and cutting
''' names to the length limit. Each test starts from the fresh forms and settings that ProgramTest
''' makes.
''' </summary>
Public Class RenameTests
    Inherits ProgramTest

    <Fact>
    Public Sub StartRenamesEveryFileAndFolderUnderTheChosenFolder()
        ' Under the default limit of 42, the kept endings and extension stay whole: "Some Very
        ' Long Game Tit" (23) plus " (disc 1) (usa)" (15) plus ".iso" (4) is 42. A second Start
        ' must change nothing.
        Dim Folder = MakeFolder("halo_2_[usa].xbe", "a__b  c.txt", "sub_dir/", "sub_dir/noext_file_with_a_very_long_name_that_goes_on_and_on", "sub_dir/some very long game title that surely exceeds the maximum (Disc 1) (USA).iso")
        Dim Renamed = {"A B C.txt", "Halo 2 (usa).xbe", "Sub Dir", "Sub Dir/Noext File With A Very Long Name That Goes", "Sub Dir/Some Very Long Game Tit (disc 1) (usa).iso"}
        PressStart(Folder)
        Assert.Equal(Renamed, Names(Folder))
        PressStart(Folder)
        Assert.Equal(Renamed, Names(Folder))
    End Sub

    <Fact>
    Public Sub TheRulesApplyToTheChosenFiles()
        Dim Folder = MakeFolder("short_name.txt", "a_name_that_is_longer_than_the_limit.txt")
        ' Index 0 chooses no files, so both names stay as they are.
        NewForm.ComboBox1.SelectedIndex = 0
        PressStart(Folder)
        Assert.Equal({"a_name_that_is_longer_than_the_limit.txt", "short_name.txt"}, Names(Folder))

        NewForm.Button3.PerformClick()
        ' With a limit of 20 and only the too-long files chosen, the long name becomes "A Name
        ' That Is L" (16) plus ".txt" (4), and the short name is untouched.
        NewForm.TextBox1.Text = "20"
        NewForm.ComboBox1.SelectedIndex = 2
        PressStart(Folder)
        Assert.Equal({"A Name That Is L.txt", "short_name.txt"}, Names(Folder))
    End Sub

    <Fact>
    Public Sub HeldEndsGoBackWhereTheyWere()
        Dim Folder = MakeFolder("FINAL FANTASY VII disc 2.bin", "Xy 2 3 4 5 (A) b+c.txt")
        ' Index 3 turns the whole name, extension included, to upper case, and "+" is dropped
        ' because code 43 is outside the default set.
        NewForm.ComboBox2.SelectedIndex = 3
        PressStart(Folder)
        Assert.Equal({"FINAL FANTASY VII DISC 2.BIN", "XY 2 3 4 5 (A) BC.TXT"}, Names(Folder))
    End Sub

    <Fact>
    Public Sub EndsThatLeaveNoRoomAreCutWithTheName()
        Dim Folder = MakeFolder("a game (disc 1) (usa).iso", "abc.longextension")
        ' With a limit of 12 there is no room for the whole endings, so they are cut along with
        ' the name: "A Game (" (8) plus ".iso" (4) is 12, and "Abc.longexte" is 12.
        NewForm.TextBox1.Text = "12"
        PressStart(Folder)
        Assert.Equal({"A Game (.iso", "Abc.longexte"}, Names(Folder))
    End Sub
End Class
