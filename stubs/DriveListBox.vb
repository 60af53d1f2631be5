' Stand-in for the DriveListBox of the VB6 compatibility library, which is not to be had here:
' a drop-down list of this machine's drives.
Namespace Microsoft.VisualBasic.Compatibility.VB6
    Public Class DriveListBox
        Inherits ComboBox

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            For Each Info As DriveInfo In DriveInfo.GetDrives()
                Items.Add(Info.Name)
            Next
        End Sub

        ''' <summary>
        ''' Reads as the selected drive's root. Setting a path selects the drive that holds it: the
        ''' longest drive root that the path starts with.
        ''' </summary>
        Public Property Drive() As String
            Get
                Return CStr(SelectedItem)
            End Get
            Set(ByVal Value As String)
                Dim Best As Integer = -1
                For K As Integer = 0 To Items.Count - 1
                    If Value.StartsWith(CStr(Items(K)), StringComparison.OrdinalIgnoreCase) AndAlso (Best < 0 OrElse Len(Items(K)) > Len(Items(Best))) Then Best = K
                Next
                SelectedIndex = Best
            End Set
        End Property
    End Class
End Namespace
