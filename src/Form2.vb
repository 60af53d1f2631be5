Public Class Form2

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' The lists change form only when the box differs from GoodCharSet.Ascii, so
        ' UpdateScreenUsingVars and RestoreCharSet can set it before they set the lists.
        If CheckBox1.Checked <> CurrentRenameSettings.GoodCharSet.Ascii Then
            If CheckBox1.Checked = True Then
                TextBox1.Text = CharsToAscii(TextBox1.Text)
                TextBox2.Text = CharsToAscii(TextBox2.Text)
            Else
                TextBox1.Text = AsciiToChars(TextBox1.Text)
                TextBox2.Text = AsciiToChars(TextBox2.Text)
            End If
        End If
        CurrentRenameSettings.GoodCharSet.Ascii = CheckBox1.Checked
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        CurrentRenameSettings.GoodCharSet.IgnoreCase = CheckBox2.Checked
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        CurrentRenameSettings.GoodCharSet.OnlyInclude = RadioButton1.Checked
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        CurrentRenameSettings.GoodCharSet.OnlyIncludeChars = TextBox1.Text
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        CurrentRenameSettings.GoodCharSet.ExcludeChars = TextBox2.Text
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        System.Diagnostics.Process.Start(AsciiWebSite)
    End Sub

    ''' <summary>
    ''' Writes each character as its code followed by ";", and a run of consecutive codes as a
    ''' range: " !#" gives "32-33;35;".
    ''' </summary>
    Private Function CharsToAscii(ByVal s As String) As String
        Dim K, First As Integer
        For K = 1 To Len(s)
            First = K
            Do While K < Len(s) AndAlso AscW(Mid(s, K + 1, 1)) = AscW(Mid(s, K, 1)) + 1
                K = K + 1
            Loop
            If K > First Then
                CharsToAscii = CharsToAscii & AscW(Mid(s, First, 1)) & "-" & AscW(Mid(s, K, 1)) & ";"
            Else
                CharsToAscii = CharsToAscii & AscW(Mid(s, K, 1)) & ";"
            End If
        Next K
    End Function

    ''' <summary>
    ''' Reads codes and ranges, each followed by ";", back into the characters themselves.
    ''' </summary>
    Private Function AsciiToChars(ByVal s As String) As String
        Dim Part As String
        Dim Bounds() As String
        Dim K As Integer
        For Each Part In Split(s, ";")
            If Part <> "" Then
                Bounds = Split(Part, "-")
                For K = Val(Bounds(0)) To Val(Bounds(UBound(Bounds)))
                    AsciiToChars = AsciiToChars & ChrW(K)
                Next K
            End If
        Next Part
    End Function

End Class
