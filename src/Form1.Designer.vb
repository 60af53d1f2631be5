Imports Microsoft.VisualBasic.Compatibility
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents DirListBox1 As Compatibility.VB6.DirListBox
    Friend WithEvents DriveListBox1 As Compatibility.VB6.DriveListBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.DirListBox1 = New Compatibility.VB6.DirListBox
        Me.DriveListBox1 = New Compatibility.VB6.DriveListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.CheckBox7 = New System.Windows.Forms.CheckBox
        Me.CheckBox8 = New System.Windows.Forms.CheckBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.CheckBox9 = New System.Windows.Forms.CheckBox
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.CheckBox10 = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'DirListBox1
        '
        Me.DirListBox1.IntegralHeight = False
        Me.DirListBox1.Location = New System.Drawing.Point(16, 80)
        Me.DirListBox1.Name = "DirListBox1"
        Me.DirListBox1.Size = New System.Drawing.Size(144, 96)
        Me.DirListBox1.TabIndex = 2
        '
        'DriveListBox1
        '
        Me.DriveListBox1.Location = New System.Drawing.Point(16, 48)
        Me.DriveListBox1.Name = "DriveListBox1"
        Me.DriveListBox1.Size = New System.Drawing.Size(144, 21)
        Me.DriveListBox1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(176, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "The following rules apply to"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Items.AddRange(New Object() {"No Files", "All Files", "Files that are too long"})
        Me.ComboBox1.Location = New System.Drawing.Point(176, 24)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(144, 21)
        Me.ComboBox1.TabIndex = 6
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(16, 264)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(48, 24)
        Me.Button1.TabIndex = 19
        Me.Button1.Text = "Start"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 192)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 32)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Maxium length of filename (Enter 0 for no maxium)"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(16, 232)
        Me.TextBox1.MaxLength = 4
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(144, 20)
        Me.TextBox1.TabIndex = 4
        Me.TextBox1.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(144, 24)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Select location of files to rename"
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(176, 200)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(232, 16)
        Me.CheckBox1.TabIndex = 16
        Me.CheckBox1.Text = "Remove funny characters from filename"
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(176, 96)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(224, 16)
        Me.CheckBox2.TabIndex = 10
        Me.CheckBox2.Text = "Do not remove items in () at end of file"
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(176, 64)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(224, 16)
        Me.CheckBox3.TabIndex = 8
        Me.CheckBox3.Text = "Do not remove items in [] at end of file"
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(176, 80)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(216, 16)
        Me.CheckBox4.TabIndex = 9
        Me.CheckBox4.Text = "Do not remove items in {} at end of file"
        '
        'CheckBox5
        '
        Me.CheckBox5.Location = New System.Drawing.Point(176, 48)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(216, 16)
        Me.CheckBox5.TabIndex = 7
        Me.CheckBox5.Text = "Change [] or {} to ()"
        '
        'CheckBox6
        '
        Me.CheckBox6.Location = New System.Drawing.Point(176, 128)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(208, 16)
        Me.CheckBox6.TabIndex = 11
        Me.CheckBox6.Text = "Change _ to space"
        '
        'CheckBox7
        '
        Me.CheckBox7.Location = New System.Drawing.Point(176, 160)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(208, 16)
        Me.CheckBox7.TabIndex = 13
        Me.CheckBox7.Text = "Remove double spaces"
        '
        'CheckBox8
        '
        Me.CheckBox8.Location = New System.Drawing.Point(176, 264)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(208, 32)
        Me.CheckBox8.TabIndex = 17
        Me.CheckBox8.Text = "If filename is to long remove all spaces before losing characters"
        '
        'Button2
        '
        Me.Button2.Enabled = False
        Me.Button2.Location = New System.Drawing.Point(328, 8)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(72, 32)
        Me.Button2.TabIndex = 18
        Me.Button2.Text = "Funny Chars"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(72, 264)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 24)
        Me.Button3.TabIndex = 20
        Me.Button3.Text = "Default Config"
        '
        'CheckBox9
        '
        Me.CheckBox9.Location = New System.Drawing.Point(176, 144)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(216, 16)
        Me.CheckBox9.TabIndex = 12
        Me.CheckBox9.Text = "Remove double _"
        '
        'ComboBox2
        '
        Me.ComboBox2.Items.AddRange(New Object() {"InitCaps", "InitCaps, Lower itmes in ()", "InitCaps, Upper itmes in ()", "All Caps", "All Lowercase", "No Change"})
        Me.ComboBox2.Location = New System.Drawing.Point(248, 176)
        Me.ComboBox2.MaxLength = 3
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(152, 21)
        Me.ComboBox2.TabIndex = 15
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(176, 176)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 16)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Choose Case:"
        '
        'CheckBox10
        '
        Me.CheckBox10.Location = New System.Drawing.Point(176, 112)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(224, 16)
        Me.CheckBox10.TabIndex = 21
        Me.CheckBox10.Text = "Do not remove lone numbers"
        '
        'Form1
        '
        Me.AcceptButton = Me.Button1
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(408, 302)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox10, Me.ComboBox2, Me.CheckBox9, Me.Button3, Me.Button2, Me.CheckBox8, Me.CheckBox7, Me.CheckBox6, Me.CheckBox5, Me.CheckBox4, Me.CheckBox3, Me.CheckBox2, Me.CheckBox1, Me.Label3, Me.TextBox1, Me.Label2, Me.Button1, Me.ComboBox1, Me.Label1, Me.DriveListBox1, Me.DirListBox1, Me.Label4})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "PreXBoxCopyTool"
        Me.ResumeLayout(False)

    End Sub

End Class
