' Renames the entries of a directory tree so that their names follow the options in
' CurrentRenameSettings, which the two forms edit and UpdateScreenUsingVars shows back.
' RenameFiles walks a folder with Dir and hands each entry to RenameFile. RenameFile splits off
' the extension and rewrites the rest. It also moves bracketed groups near the end of the name,
' and words that read as numbers, into the module-level EndStuff container. The kept pieces get
' their own casing and character filtering, and only the core name is trimmed to the length limit.
' ApplyEnds then puts the pieces back at their saved positions before the extension is appended.
' When RenameFile filters characters out of the core name, each dropped position goes to
' RemoveChar so that the saved positions stay aligned.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Module Module1
    ''' <summary>
    ''' Rules for the characters RemoveFunnyChars keeps. OnlyInclude picks whether OnlyIncludeChars
    ''' lists the allowed characters or ExcludeChars lists the banned ones. IgnoreCase makes each
    ''' character be uppercased before it is looked up.
    ''' </summary>
    Structure CharSet
        Dim OnlyInclude As Boolean
        Dim OnlyIncludeChars As String
        Dim ExcludeChars As String
        Dim IgnoreCase As Boolean
        Dim Ascii As Boolean
    End Structure

    ''' <summary>
    ''' Options read by RenameFile and its helpers; UpdateScreenUsingVars copies every field onto
    ''' the controls of Form1 and Form2.
    ''' </summary>
    Class RenameSettings
        Public Drive As String
        Public Path As String
        ''' <summary>
        ''' Limit for the whole new name, including kept pieces and extension. A value of 0 turns
        ''' the length check in RenameFile off, and with AffectedFiles 2 this limit also decides
        ''' which entries are touched.
        ''' </summary>
        Public MaxLengthOfFileName As Integer
        Public AffectedFiles As Integer
        Public ChangeBracket As Boolean
        Public EndBracket As Boolean
        Public EndBrace As Boolean
        Public EndParentheses As Boolean
        Public EndNumbers As Boolean
        Public ChangeUnderscore As Boolean
        Public RemoveDoubleUnderscore As Boolean
        Public RemoveDoubleSpace As Boolean
        Public RemoveFunnyChars As Boolean
        Public GoodCharSet As CharSet
        ''' <summary>
        ''' A 0 to 4 index into the modes of ChangeCase; 5, "No Change", leaves the case alone.
        ''' </summary>
        Public ChangeCase As Integer
        Public IfLongRemoveSpaces As Boolean
    End Class

    ''' <summary>
    ''' A piece of the name set aside during renaming. ApplyEnds reinserts Text at the 1-based
    ''' Start, counted in the string as it stands once earlier pieces are back in place. Length is
    ''' the count that TotalLength and RemoveChar rely on.
    ''' </summary>
    Private Class EndItem
        Public Text As String
        Public Start As Integer
        Public Length As Integer
        ''' <summary>
        ''' A piece counts as a number when the text left by ApplyNumberRules survives a round trip
        ''' through Val unchanged. For " (v1.0)" the rest is "10", and Val gives 10, so the test is
        ''' True. For " (Live)" the rest is "LIE", and Val gives 0, so the test fails.
        ''' </summary>
        Public Function IsNumber() As Boolean
            Dim temp, temp2 As String
            temp2 = ApplyNumberRules(Text)
            If Len(temp2) > 0 Then
                temp = temp2
                ' With Option Strict Off the Double from Val turns back into text here, so
                ' trailing letters make the strings differ ("12A" becomes "12"). Leading zeros
                ' were already dropped, so "007" passes as "7".
                temp2 = Val(temp2)
                IsNumber = (temp = temp2)
            Else
                IsNumber = False
            End If
        End Function
    End Class

    ''' <summary>
    ''' Typed list of EndItem. KeepEndItems and KeepEndNumbers add entries left to right, and that
    ''' order is the order in which ApplyEnds reinserts them and RemoveFunnyEnds and RemoveChar
    ''' shift them.
    ''' </summary>
    Private Class EndItems
        Inherits CollectionBase
        Default Public Property Item(ByVal Index As Integer) As EndItem
            Get
                Return CType(List.Item(Index), EndItem)
            End Get
            Set(ByVal Value As EndItem)
                List.Item(Index) = Value
            End Set
        End Property

        Public Sub Add(ByVal Item As EndItem)
            List.Add(Item)
        End Sub

    End Class

    ''' <summary>
    ''' Everything set aside from one file name: Items from KeepEndItems, NItems from KeepEndNumbers
    ''' and Extension from GetExtension. NItems positions are counted in the string left after Items
    ''' were removed. That is why ApplyEnds restores NItems first and RemoveChar maps through NItems
    ''' before Items.
    ''' </summary>
    Private Class EndItemsContainer
        Private PropertyItems As EndItems
        Private PropertyNItems As EndItems
        Private PropertyExtension As String

        Public Property Items() As EndItems
            Get
                Return PropertyItems
            End Get
            Set(ByVal Value As EndItems)
                PropertyItems = Value
            End Set
        End Property

        Public Property NItems() As EndItems
            Get
                Return PropertyNItems
            End Get
            Set(ByVal Value As EndItems)
                PropertyNItems = Value
            End Set
        End Property

        Public Property Extension() As String
            Get
                Return PropertyExtension
            End Get
            Set(ByVal Value As String)
                PropertyExtension = Value
            End Set
        End Property

        Default Public Property Item(ByVal Index As Integer) As EndItem
            Get
                Return PropertyItems(Index)
            End Get
            Set(ByVal Value As EndItem)
                PropertyItems(Index) = Value
            End Set
        End Property

        Public Property NItem(ByVal Index As Integer) As EndItem
            Get
                Return PropertyNItems(Index)
            End Get
            Set(ByVal Value As EndItem)
                PropertyNItems(Index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Room the kept pieces need beside the core name. With " (1999)" (7 characters) and ".txt"
        ''' (4) the total is 11, so a limit of 42 leaves 31 characters for the core.
        ''' </summary>
        Public Function TotalLength() As Integer
            Dim K As Integer
            TotalLength = 0
            For K = 0 To Items.Count - 1
                TotalLength = TotalLength + Item(K).Length
            Next K
            For K = 0 To NItems.Count - 1
                TotalLength = TotalLength + NItem(K).Length
            Next K
            TotalLength = TotalLength + Len(Extension)
        End Function

        Public Sub ChangeStart(ByVal Offset As Integer)
            Dim K As Integer
            For K = 0 To Items.Count - 1
                Item(K).Start = Item(K).Start + Offset
            Next K
            For K = 0 To NItems.Count - 1
                NItem(K).Start = NItem(K).Start + Offset
            Next K
        End Sub

        ''' <summary>
        ''' A bracket group that reads as a number, and every number word, is uppercased only when
        ''' UCaseNumbers is True and lowercased otherwise. Other groups are always uppercased, so
        ''' with False " (V2)" becomes " (v2)" while " (Live)" becomes " (LIVE)".
        ''' </summary>
        Public Sub UCaseEnds(ByVal UCaseNumbers As Boolean)
            Dim K As Integer
            For K = 0 To Items.Count - 1
                If Item(K).IsNumber Then
                    If UCaseNumbers Then
                        Item(K).Text = UCase(Item(K).Text)
                    Else
                        Item(K).Text = LCase(Item(K).Text)
                    End If
                Else
                    Item(K).Text = UCase(Item(K).Text)
                End If
            Next K

            For K = 0 To NItems.Count - 1
                If UCaseNumbers Then
                    NItem(K).Text = UCase(NItem(K).Text)
                Else
                    NItem(K).Text = LCase(NItem(K).Text)
                End If
            Next K
        End Sub

        Public Sub LCaseEnds()
            Dim K As Integer
            For K = 0 To Items.Count - 1
                Item(K).Text = LCase(Item(K).Text)
            Next K
            For K = 0 To NItems.Count - 1
                NItem(K).Text = LCase(NItem(K).Text)
            Next K
        End Sub

        ''' <summary>
        ''' Number-like groups and all number words go lowercase. Other groups get InitCaps, so "
        ''' (live set)" becomes " (Live Set)".
        ''' </summary>
        Public Sub InitCapsEnds()
            Dim K As Integer
            For K = 0 To Items.Count - 1
                If Item(K).IsNumber Then
                    Item(K).Text = LCase(Item(K).Text)
                Else
                    Item(K).Text = InitCaps(Item(K).Text)
                End If
            Next K

            For K = 0 To NItems.Count - 1
                NItem(K).Text = LCase(NItem(K).Text)
            Next K
        End Sub

        ''' <summary>
        ''' Filters each kept piece with the current rules. CalcEnds is False, so RemoveChar is not
        ''' called here. Instead each Start moves left by the characters removed from earlier pieces
        ''' of the same list, since ApplyEnds inserts them one after another. If " (a#b)" shrinks
        ''' from 6 to 5 characters, the next item's Start drops by 1.
        ''' </summary>
        Public Sub RemoveFunnyEnds()
            Dim K, TmpLen, Offset As Integer
            Offset = 0
            For K = 0 To Items.Count - 1
                Item(K).Start = Item(K).Start - Offset
                Item(K).Text = RemoveFunnyChars(Item(K).Text, False)
                TmpLen = Item(K).Length
                Item(K).Length = Len(Item(K).Text)
                Offset = Offset + (TmpLen - Item(K).Length)
            Next K
            Offset = 0
            For K = 0 To NItems.Count - 1
                NItem(K).Start = NItem(K).Start - Offset
                NItem(K).Text = RemoveFunnyChars(NItem(K).Text, False)
                TmpLen = NItem(K).Length
                NItem(K).Length = Len(NItem(K).Text)
                Offset = Offset + (TmpLen - NItem(K).Length)
            Next K
        End Sub

        Public Sub New()
            PropertyItems = New EndItems
            PropertyNItems = New EndItems
        End Sub
    End Class

    ''' <summary>
    ''' Copy of the character rules taken by SaveOffCharSet, so that RestoreCharSet can put the
    ''' Form2 controls back.
    ''' </summary>
    Dim OldCharSet As CharSet
    Public WithEvents NewCharSetForm As Form2
    Public WithEvents NewForm As Form1
    ''' <summary>
    ''' Default limit written to MaxLengthOfFileName by DefaultSettings.
    ''' </summary>
    Public Const MaxFileLength As Integer = 42
    Public Const AsciiWebSite As String = "http://www.asciitable.com"
    Public CurrentRenameSettings As RenameSettings
    Public AffectedFilesByLengthHolder As String
    ''' <summary>
    ''' Pieces set aside from the entry RenameFile is working on. A fresh container is made for each
    ''' entry that passes the AffectedFiles checks, and the helpers that read it depend on that.
    ''' </summary>
    Private EndStuff As EndItemsContainer
    ''' <summary>
    ''' True once KeepEndItems or KeepEndNumbers has run for the current entry, meaning ApplyEnds
    ''' must put the pieces back. It is cleared when the pieces are merged early for a tight limit.
    ''' </summary>
    Private EndHolding As Boolean

    ''' <summary>
    ''' Creates the settings and both forms, then blocks in Form1's modal dialog; the program ends
    ''' when that dialog closes.
    ''' </summary>
    Sub Main(ByVal CmdArgs() As String)
        CurrentRenameSettings = New RenameSettings
        NewForm = New Form1
        NewCharSetForm = New Form2
        NewForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' CharSet is a structure, so this assignment keeps an independent copy that later edits to
    ''' GoodCharSet do not alter.
    ''' </summary>
    Public Sub SaveOffCharSet()
        OldCharSet = CurrentRenameSettings.GoodCharSet
    End Sub

    ''' <summary>
    ''' Writes the saved rules back onto the Form2 controls, not into CurrentRenameSettings. It also
    ''' unticks Form1's CheckBox1, the box UpdateScreenUsingVars ties to RemoveFunnyChars.
    ''' </summary>
    Public Sub RestoreCharSet()
        NewForm.CheckBox1.Checked = False
        NewCharSetForm.CheckBox2.Checked = OldCharSet.IgnoreCase
        NewCharSetForm.CheckBox1.Checked = OldCharSet.Ascii
        NewCharSetForm.RadioButton1.Checked = OldCharSet.OnlyInclude
        NewCharSetForm.TextBox1.Text = OldCharSet.OnlyIncludeChars
        NewCharSetForm.TextBox2.Text = OldCharSet.ExcludeChars
    End Sub

    ''' <summary>
    ''' DirectoryPath must end in a backslash, since names are joined to it directly. Dir keeps one
    ''' enumeration, so recursing into a subfolder restarts it. J counts the folders met here so
    ''' far, and after each recursion DirectorySkip reopens this listing past J folders, so the next
    ''' Dir() continues after the current one.
    ''' </summary>
    Public Sub RenameFiles(ByVal DirectoryPath As String)
        Dim FileName As String
        Dim J As Integer
        FileName = Dir(DirectoryPath, FileAttribute.Directory)
        Do While FileName <> ""
            ' RenameFile returns the entry's current name, so the attribute check and the
            ' recursion use the renamed path.
            FileName = RenameFile(FileName, DirectoryPath)
            If (GetAttr(DirectoryPath & FileName) And vbDirectory) = vbDirectory Then
                RenameFiles(DirectoryPath & FileName & "\")
                J = J + 1
                DirectorySkip(DirectoryPath, J)
            End If
            FileName = Dir()
        Loop
    End Sub

    ''' <summary>
    ''' Renames one entry of DirectoryPath by the rules and returns its current name. It must not
    ''' call Dir, because RenameFiles relies on Dir's single enumeration.
    ''' </summary>
    Private Function RenameFile(ByVal FileName As String, ByVal DirectoryPath As String) As String
        Dim s As String
        RenameFile = FileName
        With CurrentRenameSettings
            ' AffectedFiles is the ComboBox1 index: 0 no files, 1 all, 2 too long.
            If .AffectedFiles = 0 Then Exit Function
            ' Mode 2 touches only names longer than the limit. The test counts the full name with
            ' its extension, so a 40-character name under a limit of 42 is left alone.
            If .AffectedFiles = 2 And Len(FileName) <= .MaxLengthOfFileName Then Exit Function
            EndStuff = New EndItemsContainer
            EndHolding = False
            ' Must run first, because it fills EndStuff.Extension and leaves later steps only the
            ' part before the last dot.
            s = GetExtension(FileName)
            ' Brackets are converted before the pieces are searched, so converted groups are found
            ' as parentheses; both searches skip '[' and '{' while ChangeBracket is on.
            If .ChangeBracket Then s = ChangeBracket(s)
            If .ChangeUnderscore Then s = ChangeUnderscore(s)
            If .RemoveDoubleUnderscore Then s = RemoveDoubleUnderscore(s)
            If .RemoveDoubleSpace Then s = RemoveDoubleSpace(s)
            ' Bracket groups come out before number words, so KeepEndNumbers scans only what is
            ' left and counts its positions in that shorter string.
            If .EndParentheses Or .EndBracket Or .EndBrace Then s = KeepEndItems(s)
            If .EndNumbers Then s = KeepEndNumbers(s)
            If .RemoveFunnyChars Then
                ' True makes each character dropped from the core update the saved starts through
                ' RemoveChar; RemoveFunnyEnds then filters the pieces themselves.
                s = RemoveFunnyChars(s, True)
                EndStuff.RemoveFunnyEnds()
            End If
            ' Casing runs after the pieces are set aside, so the core, the pieces and the
            ' extension can follow different rules.
            s = ChangeCase(s, .ChangeCase)
            If (.MaxLengthOfFileName <> 0) And (Len(s) + EndStuff.TotalLength > .MaxLengthOfFileName) Then
                If .IfLongRemoveSpaces Then s = RemoveSpaces(s)
                If Len(s) + EndStuff.TotalLength > .MaxLengthOfFileName Then
                    ' Ends that leave no room go back into the name first and are cut with it.
                    If EndStuff.TotalLength > .MaxLengthOfFileName Then
                        s = ApplyEnds(s)
                        ' With the lists empty, TotalLength falls to the extension length.
                        ' EndHolding is cleared so the pieces are not inserted a second time.
                        EndStuff.Items.Clear()
                        EndStuff.NItems.Clear()
                        EndHolding = False
                        ' An extension longer than the limit is appended now and blanked, so
                        ' TotalLength becomes 0 and CutString trims the extension too.
                        If Len(EndStuff.Extension) > .MaxLengthOfFileName Then
                            s = SetExtension(s)
                            EndStuff.Extension = ""
                        End If
                    End If
                    ' Limit 42, core 40, pieces plus extension 11: the core is cut to 31
                    ' characters.
                    s = CutString(s)
                End If
            End If
        End With
        ' Pieces go back before the extension is appended, because their Start values are counted
        ' in the core string.
        If EndHolding Then s = ApplyEnds(s)
        s = SetExtension(s)
        ' Rename is called only when the name really changes.
        If s <> FileName Then
            Rename(DirectoryPath & FileName, DirectoryPath & s)
            RenameFile = s
        End If
    End Function

    ''' <summary>
    ''' Swaps in a rule set that excludes only the space, runs both filtering passes so the core and
    ''' the pieces lose their spaces, then restores the user's rules from the copy in TmpCharSet.
    ''' </summary>
    Private Function RemoveSpaces(ByVal s As String) As String
        Dim TmpCharSet As CharSet

        TmpCharSet = CurrentRenameSettings.GoodCharSet
        CurrentRenameSettings.GoodCharSet.OnlyInclude = False
        CurrentRenameSettings.GoodCharSet.ExcludeChars = " "
        RemoveSpaces = RemoveFunnyChars(s, True)
        EndStuff.RemoveFunnyEnds()
        CurrentRenameSettings.GoodCharSet = TmpCharSet
    End Function

    ''' <summary>
    ''' Finds the last '.' by repeating InStr from just past each hit. From that dot on, dot
    ''' included, is the extension: "a.b.txt" gives "a.b" and ".txt", and a name without a dot keeps
    ''' everything with an empty extension.
    ''' </summary>
    Private Function GetExtension(ByVal s As String) As String
        Dim FoundExtension As Integer
        Dim ExtensionCheck As Integer
        FoundExtension = 0
        ExtensionCheck = InStr(s, ".")
        Do While ExtensionCheck > 0
            FoundExtension = ExtensionCheck
            ExtensionCheck = InStr(ExtensionCheck + 1, s, ".")
        Loop
        If FoundExtension = 0 Then
            GetExtension = s
            EndStuff.Extension = ""
        Else
            GetExtension = Mid(s, 1, FoundExtension - 1)
            EndStuff.Extension = Mid(s, FoundExtension)
        End If
    End Function

    ''' <summary>
    ''' RenameFile first clears the pieces when they exceed the limit, and the extension when it
    ''' alone does, so the length passed to Mid is never negative here.
    ''' </summary>
    Public Function CutString(ByVal s As String) As String
        CutString = Mid(s, 1, CurrentRenameSettings.MaxLengthOfFileName - EndStuff.TotalLength)
    End Function

    Private Function SetExtension(ByVal s As String) As String
        SetExtension = s & EndStuff.Extension
    End Function

    ''' <summary>
    ''' Each piece is spliced in after Start - 1 characters of the growing string, NItems first, so
    ''' every Start is counted with the earlier pieces restored. For example, " 07" at Start 6 turns
    ''' "Track Intro" into "Track 07 Intro". A Start past the end simply appends the piece.
    ''' </summary>
    Private Function ApplyEnds(ByVal s As String) As String
        Dim K As Integer
        ApplyEnds = s

        For K = 0 To EndStuff.NItems.Count - 1
            ApplyEnds = Mid(ApplyEnds, 1, EndStuff.NItem(K).Start - 1) & EndStuff.NItem(K).Text & Mid(ApplyEnds, EndStuff.NItem(K).Start)
        Next K

        For K = 0 To EndStuff.Items.Count - 1
            ApplyEnds = Mid(ApplyEnds, 1, EndStuff.Item(K).Start - 1) & EndStuff.Item(K).Text & Mid(ApplyEnds, EndStuff.Item(K).Start)
        Next K
    End Function

    ''' <summary>
    ''' Reopens the listing and reads entries until the NumberOfDirsToSkip-th folder has been read.
    ''' With a.txt, Sub1, b.txt, Sub2 and a count of 1, it stops on Sub1, and the caller's next
    ''' Dir() gives b.txt.
    ''' </summary>
    Private Sub DirectorySkip(ByVal DirectoryPath As String, ByVal NumberOfDirsToSkip As Integer)
        Dim J As Integer
        Dim TempString As String

        TempString = Dir(DirectoryPath, FileAttribute.Directory)
        If (GetAttr(DirectoryPath & TempString) And vbDirectory) = vbDirectory Then J = J + 1
        Do While J <> NumberOfDirsToSkip
            TempString = Dir()
            If (GetAttr(DirectoryPath & TempString) And vbDirectory) = vbDirectory Then J = J + 1
        Loop
    End Sub

    ''' <summary>
    ''' Drive and Path are left as they are. ChangeCase 1 gives an init-capped core with lowercase
    ''' pieces.
    ''' </summary>
    Public Sub DefaultSettings()
        With CurrentRenameSettings
            .AffectedFiles = 1
            .ChangeBracket = True
            .ChangeCase = 1
            .ChangeUnderscore = True
            .EndBrace = False
            .EndBracket = False
            .EndParentheses = True
            .EndNumbers = True
            .MaxLengthOfFileName = MaxFileLength
            .IfLongRemoveSpaces = False
            .RemoveDoubleSpace = True
            .RemoveDoubleUnderscore = False
            .RemoveFunnyChars = True
            With .GoodCharSet
                .OnlyInclude = True
                .Ascii = True
                .IgnoreCase = True
                .OnlyIncludeChars = "32-33;35-41;45-46;48-57;64-91;93-96;123;125-126;"
                .ExcludeChars = "44;"
            End With
        End With
        UpdateScreenUsingVars()
    End Sub

    ''' <summary>
    ''' ComboBox1 and ComboBox2 take the AffectedFiles and ChangeCase values as SelectedIndex
    ''' directly, so those values must stay within the item counts of the lists.
    ''' </summary>
    Private Sub UpdateScreenUsingVars()
        With CurrentRenameSettings
            NewForm.DriveListBox1.Drive = .Drive
            NewForm.DirListBox1.Path = .Path
            NewForm.TextBox1.Text = .MaxLengthOfFileName
            NewForm.ComboBox1.SelectedIndex = .AffectedFiles
            NewForm.CheckBox5.Checked = .ChangeBracket
            NewForm.CheckBox6.Checked = .ChangeUnderscore
            NewForm.CheckBox1.Checked = .RemoveFunnyChars
            NewForm.CheckBox3.Checked = .EndBracket
            NewForm.CheckBox4.Checked = .EndBrace
            NewForm.CheckBox2.Checked = .EndParentheses
            NewForm.CheckBox10.Checked = .EndNumbers
            NewForm.CheckBox9.Checked = .RemoveDoubleUnderscore
            NewForm.CheckBox7.Checked = .RemoveDoubleSpace
            NewForm.ComboBox2.SelectedIndex = .ChangeCase
            NewForm.CheckBox8.Checked = .IfLongRemoveSpaces
            With .GoodCharSet
                NewCharSetForm.CheckBox2.Checked = .IgnoreCase
                NewCharSetForm.CheckBox1.Checked = .Ascii
                NewCharSetForm.RadioButton1.Checked = .OnlyInclude
                NewCharSetForm.TextBox1.Text = .OnlyIncludeChars
                NewCharSetForm.TextBox2.Text = .ExcludeChars
            End With
        End With
    End Sub

    ''' <summary>
    ''' After this, '(' and ')' are the only brackets left in the name.
    ''' </summary>
    Private Function ChangeBracket(ByVal s As String) As String
        ChangeBracket = Replace(s, "[", "(")
        ChangeBracket = Replace(ChangeBracket, "]", ")")
        ChangeBracket = Replace(ChangeBracket, "{", "(")
        ChangeBracket = Replace(ChangeBracket, "}", ")")
    End Function

    ''' <summary>
    ''' Moves bracket groups that open in the last part of the name into EndStuff.Items and returns
    ''' the name without them. The scan starts at 65% of the length, rounded by CInt, and takes the
    ''' earliest enabled opener, the nearest closer after it and one space just before the opener.
    ''' For "Name (a) (b)" (12 characters) the scan starts at 8, so " (b)" is kept (Start 9, Length
    ''' 4) and "Name (a)" is returned.
    ''' </summary>
    Private Function KeepEndItems(ByVal s As String) As String
        Dim NewItem As EndItem
        Dim TempLastOpen, EndPos, StartPos, NextStart As Integer
        Dim TempTotal As String
        EndHolding = True

        NextStart = CInt(Len(s) * 0.65)
        EndPos = NextStart

        Do
            TempLastOpen = 0
            If CurrentRenameSettings.EndParentheses Then TempLastOpen = InStr(NextStart, s, "(")
            If Not CurrentRenameSettings.ChangeBracket Then
                If CurrentRenameSettings.EndBracket Then
                    StartPos = InStr(NextStart, s, "[")
                    If StartPos <> 0 And (TempLastOpen = 0 Or StartPos < TempLastOpen) Then TempLastOpen = StartPos
                End If
                If CurrentRenameSettings.EndBrace Then
                    StartPos = InStr(NextStart, s, "{")
                    If StartPos <> 0 And (TempLastOpen = 0 Or StartPos < TempLastOpen) Then TempLastOpen = StartPos
                End If
            End If
            If TempLastOpen <= 0 Then Exit Do
            NextStart = TempLastOpen
            TempLastOpen = 0
            If CurrentRenameSettings.EndParentheses Then TempLastOpen = InStr(NextStart, s, ")")
            If Not CurrentRenameSettings.ChangeBracket Then
                StartPos = InStr(NextStart, s, "]")
                If StartPos <> 0 And (TempLastOpen = 0 Or StartPos < TempLastOpen) Then TempLastOpen = StartPos
                StartPos = InStr(NextStart, s, "}")
                If StartPos <> 0 And (TempLastOpen = 0 Or StartPos < TempLastOpen) Then TempLastOpen = StartPos
            End If

            If TempLastOpen > 0 Then
                EndPos = TempLastOpen
            Else
                Exit Do
            End If
            If Mid(s, NextStart - 1, 1) = " " Then NextStart = NextStart - 1
            NewItem = New EndItem
            NewItem.Start = NextStart
            NewItem.Length = EndPos - NextStart + 1
            NewItem.Text = Mid(s, NewItem.Start, NewItem.Length)
            EndStuff.Items.Add(NewItem)
            ' The next search starts just after this group, so no text is taken twice.
            NextStart = NewItem.Start + NewItem.Length
        Loop

        ' Rebuilds the name backwards from an item whose Start is Len(s)+1. It prepends the text
        ' between each group's end and the following group's start, then adds the text before the
        ' first group.
        NewItem = New EndItem
        NewItem.Start = Len(s) + 1
        For StartPos = EndStuff.Items.Count - 1 To 0 Step -1
            NextStart = EndStuff.Item(StartPos).Start + EndStuff.Item(StartPos).Length
            TempTotal = Mid(s, NextStart, NewItem.Start - NextStart) & TempTotal
            NewItem = EndStuff.Item(StartPos)
        Next StartPos
        TempTotal = Mid(s, 1, NewItem.Start - 1) & TempTotal
        KeepEndItems = TempTotal
    End Function

    ''' <summary>
    ''' Sets aside space-separated pieces that read as numbers into EndStuff.NItems and returns the
    ''' name without them. The first word is taken from position 1 without its trailing space. Each
    ''' later piece starts at the space before it and runs to the next space. A piece opening with
    ''' '(' (or '[' / '{' while brackets are unconverted) runs instead to a closer followed by a
    ''' space. For "Track 07 Intro", " 07" (Start 6, Length 3) is kept and "Track Intro" is
    ''' returned.
    ''' </summary>
    Private Function KeepEndNumbers(ByVal s As String) As String
        Dim TempOpen, TempClose, TempTotal, FirstBracket As String
        Dim IgnoreBracket, KeepScanning As Boolean
        Dim SpaceCheck, NextStart, EndPos, StartPos, NextSpace As Integer
        Dim NewItem As EndItem
        Dim FirstWord As Boolean
        EndHolding = True

        EndPos = NextStart
        KeepScanning = True
        IgnoreBracket = False
        FirstWord = True

        Do While KeepScanning
            KeepScanning = False

            If FirstWord Then
                NextSpace = 1
                FirstWord = False
                IgnoreBracket = True
            Else
                NextSpace = InStr(NextStart, s, " ")
            End If

            If NextSpace > 0 Then
                NextStart = NextSpace
                If IgnoreBracket Then
                    TempOpen = " "
                    IgnoreBracket = False
                Else
                    TempOpen = Mid(s, NextStart + 1, 1)
                End If
                TempClose = " "
                If TempOpen = "(" Then TempClose = ") "
                If Not CurrentRenameSettings.ChangeBracket Then
                    Select Case TempOpen
                        Case "["
                            TempClose = "] "
                        Case "{"
                            TempClose = "} "
                    End Select
                End If

                ' Searching for ") " rather than ")" ends a bracket piece only at a closer
                ' followed by a space; EndPos then lands on that space, which the piece excludes.
                SpaceCheck = InStr(NextStart + 1, s, TempClose)
                If SpaceCheck = 0 Then
                    ' With no terminator found, EndPos ends up as Len(s) + 1 for either width of
                    ' TempClose, so the piece runs to the last character.
                    SpaceCheck = Len(s) + 1 - (Len(TempClose) - 1)
                End If
                If SpaceCheck > 0 Then
                    KeepScanning = True
                    EndPos = SpaceCheck + (Len(TempClose) - 1)
                End If
            End If

            If KeepScanning Then
                NewItem = New EndItem
                NewItem.Start = NextStart
                NewItem.Length = EndPos - NextStart
                NewItem.Text = Mid(s, NewItem.Start, NewItem.Length)
                NextStart = NewItem.Start + NewItem.Length
                ' A number-like piece is kept only if it is not the whole name, so a name that is
                ' just "2001" is never emptied.
                If NewItem.IsNumber And (NewItem.Text <> s) Then
                    EndStuff.NItems.Add(NewItem)
                ElseIf (FirstBracket <> TempOpen) And (NewItem.Text <> s) AndAlso Len(TempClose) > 1 Then
                    IgnoreBracket = True
                    NextStart = NewItem.Start
                    KeepScanning = True
                End If
            End If
        Loop

        NewItem = New EndItem
        NewItem.Start = Len(s) + 1
        For StartPos = EndStuff.NItems.Count - 1 To 0 Step -1
            NextStart = EndStuff.NItems(StartPos).Start + EndStuff.NItems(StartPos).Length
            TempTotal = Mid(s, NextStart, NewItem.Start - NextStart) & TempTotal
            NewItem = EndStuff.NItems(StartPos)
        Next StartPos
        TempTotal = Mid(s, 1, NewItem.Start - 1) & TempTotal
        KeepEndNumbers = TempTotal
    End Function

    Private Function ChangeUnderscore(ByVal s As String) As String
        ChangeUnderscore = Replace(s, "_", " ")
    End Function

    ''' <summary>
    ''' Normalises a piece for the numeric test. It uppercases, then drops V, K, '&amp;',
    ''' parentheses (and '[', ']', '{', '}' when ChangeBracket is off), dots and spaces. It then
    ''' strips leading zeros while more than one character remains, so " (v1.0)" gives "10", "128k"
    ''' gives "128" and "000" gives "0".
    ''' </summary>
    Public Function ApplyNumberRules(ByVal s As String) As String
        ApplyNumberRules = Replace(UCase(s), "V", "")
        ApplyNumberRules = Replace(ApplyNumberRules, "K", "")
        ApplyNumberRules = Replace(ApplyNumberRules, "&", "")

        ApplyNumberRules = Replace(ApplyNumberRules, "(", "")
        ApplyNumberRules = Replace(ApplyNumberRules, ")", "")
        If Not CurrentRenameSettings.ChangeBracket Then
            ApplyNumberRules = Replace(ApplyNumberRules, "[", "")
            ApplyNumberRules = Replace(ApplyNumberRules, "]", "")
            ApplyNumberRules = Replace(ApplyNumberRules, "{", "")
            ApplyNumberRules = Replace(ApplyNumberRules, "}", "")
        End If

        ApplyNumberRules = Replace(ApplyNumberRules, ".", "")
        ApplyNumberRules = Replace(ApplyNumberRules, " ", "")
        Do While (Len(ApplyNumberRules) > 1) And (Mid(ApplyNumberRules, 1, 1) = "0")
            ApplyNumberRules = Mid(ApplyNumberRules, 2)
        Loop
    End Function

    Private Function RemoveDoubleUnderscore(ByVal s As String) As String
        RemoveDoubleUnderscore = s
        ' Replace works on non-overlapping matches, so one pass turns "___" into "__"; the loop
        ' repeats until any run has become one underscore.
        Do While InStr(RemoveDoubleUnderscore, "__") > 0
            RemoveDoubleUnderscore = Replace(RemoveDoubleUnderscore, "__", "_")
        Loop
    End Function

    Private Function RemoveDoubleSpace(ByVal s As String) As String
        RemoveDoubleSpace = s
        ' Same repeat as for underscores: "a    b" becomes "a  b", then "a b".
        Do While InStr(RemoveDoubleSpace, "  ") > 0
            RemoveDoubleSpace = Replace(RemoveDoubleSpace, "  ", " ")
        Loop
    End Function

    ''' <summary>
    ''' Modes 0, 1 and 2 give the core InitCaps, with the pieces init-capped, lowercased or
    ''' uppercased respectively and a lowercase extension. Mode 3 uppercases everything, number
    ''' pieces included, and mode 4 lowercases everything. Any other index, such as 5, changes
    ''' nothing.
    ''' </summary>
    Private Function ChangeCase(ByVal s As String, ByVal i As Integer) As String
        ChangeCase = s
        Select Case i
            Case 0
                ChangeCase = InitCaps(ChangeCase)
                EndStuff.InitCapsEnds()
                EndStuff.Extension = LCase(EndStuff.Extension)
            Case 1
                ChangeCase = InitCaps(ChangeCase)
                EndStuff.LCaseEnds()
                EndStuff.Extension = LCase(EndStuff.Extension)
            Case 2
                ChangeCase = InitCaps(ChangeCase)
                EndStuff.UCaseEnds(False)
                EndStuff.Extension = LCase(EndStuff.Extension)
            Case 3
                ChangeCase = UCase(ChangeCase)
                EndStuff.UCaseEnds(True)
                EndStuff.Extension = UCase(EndStuff.Extension)
            Case 4
                ChangeCase = LCase(ChangeCase)
                EndStuff.LCaseEnds()
                EndStuff.Extension = LCase(EndStuff.Extension)
        End Select
    End Function

    ''' <summary>
    ''' Lowercases the text, then uppercases the first a-z letter at the start and after each space.
    ''' Other characters keep the capital pending, so "(live) 2nd" becomes "(Live) 2Nd".
    ''' </summary>
    Public Function InitCaps(ByVal s As String) As String
        Dim Capitalizing As Boolean
        Dim s2 As String
        Dim CharCode, K As Integer
        Capitalizing = False
        For K = 1 To Len(s)
            s2 = LCase(Mid(s, K, 1))
            CharCode = Asc(s2)
            If K = 1 And s2 <> " " Then Capitalizing = True
            If s2 = " " Then
                Capitalizing = True
            ElseIf Capitalizing Then
                If CharCode >= 97 And CharCode <= 122 Then
                    s2 = UCase(s2)
                    Capitalizing = False
                End If
            End If
            InitCaps = InitCaps & s2
        Next K
    End Function

    ''' <summary>
    ''' Builds the result right to left, keeping a character when its presence in the chosen list
    ''' equals OnlyInclude. Listed characters survive in include mode and unlisted ones in exclude
    ''' mode; the lookup is a plain InStr on the list text.
    ''' </summary>
    Public Function RemoveFunnyChars(ByVal s As String, ByVal CalcEnds As Boolean) As String
        Dim TmpCharSet As String
        Dim TmpChar As String
        Dim InChars As Boolean
        Dim K As Integer

        If CurrentRenameSettings.GoodCharSet.OnlyInclude Then
            TmpCharSet = CurrentRenameSettings.GoodCharSet.OnlyIncludeChars
        Else
            TmpCharSet = CurrentRenameSettings.GoodCharSet.ExcludeChars
        End If

        For K = Len(s) To 1 Step -1
            TmpChar = Mid(s, K, 1)
            Dim TmpChar2 As String
            ' The uppercase form is only used for lookup; the original character is what gets
            ' kept.
            If CurrentRenameSettings.GoodCharSet.IgnoreCase Then
                TmpChar2 = UCase(TmpChar)
            Else
                TmpChar2 = TmpChar
            End If
            InChars = (InStr(TmpCharSet, TmpChar2) > 0)
            If InChars = CurrentRenameSettings.GoodCharSet.OnlyInclude Then
                RemoveFunnyChars = TmpChar & RemoveFunnyChars
            ElseIf CalcEnds Then
                RemoveChar(K)
            End If
        Next K
    End Function

    ''' <summary>
    ''' Called when core character Index is dropped. Index is mapped into NItems terms by adding the
    ''' length of each number piece at or before it, and the pieces after it move left by one. The
    ''' mapped value is then checked against Items the same way, because Items positions count the
    ''' NItems text. With an NItem at Start 5, Length 3 and an Item at Start 12, dropping character
    ''' 7 maps it to 10 and moves the Item to 11.
    ''' </summary>
    Sub RemoveChar(ByVal Index As Integer)
        Dim J As Integer
        Dim NewIndex As Integer
        NewIndex = Index
        For J = 0 To EndStuff.NItems.Count - 1
            If NewIndex >= EndStuff.NItem(J).Start Then
                NewIndex = NewIndex + EndStuff.NItem(J).Length
            Else
                EndStuff.NItem(J).Start = EndStuff.NItem(J).Start - 1
            End If
        Next J
        For J = 0 To EndStuff.Items.Count - 1
            If NewIndex >= EndStuff.Item(J).Start Then
                NewIndex = NewIndex + EndStuff.Item(J).Length
            Else
                EndStuff.Item(J).Start = EndStuff.Item(J).Start - 1
            End If
        Next J
    End Sub

End Module
