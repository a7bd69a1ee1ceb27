' Stand-in for Microsoft.WindowsMobile.Forms, the phone's picture and contact pickers, as plain
' Windows Forms dialogs.
Imports Microsoft.WindowsMobile.PocketOutlook

Namespace Microsoft.WindowsMobile.Forms

    Public Class SelectPictureDialog
        Implements IDisposable

        Private Dialogue As New OpenFileDialog With {.Filter = "Images|*.jpg;*.jpeg;*.png;*.bmp;*.gif"}

        Public Property CameraAccess() As Boolean

        ''' <summary>
        ''' "" when the dialog was cancelled.
        ''' </summary>
        Public ReadOnly Property FileName() As String = ""

        Public Function ShowDialog() As DialogResult
            ShowDialog = Dialogue.ShowDialog()
            If ShowDialog = DialogResult.OK Then _FileName = Dialogue.FileName
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Dialogue.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' A small window listing the store's contacts by FileAs; Ok or a double tap chooses one.
    ''' </summary>
    Public Class ChooseContactDialog
        Inherits Form

        Public Property HideNew() As Boolean
        Public Property ChooseContactOnly() As Boolean
        Public Property RequiredProperties() As ContactProperty()

        ''' <summary>
        ''' Nothing when the dialog was cancelled.
        ''' </summary>
        Public ReadOnly Property SelectedContact() As Contact

        Private Liste As New ListBox With {.Dock = DockStyle.Fill}
        Private Contacts As New List(Of Contact)

        Public Sub New()
            Dim BoutonOk As New Button With {.Text = "Ok", .Dock = DockStyle.Bottom}
            Text = "Contacts"
            Controls.Add(Liste)
            Controls.Add(BoutonOk)
            For Each LeContact As Contact In New OutlookSession().Contacts.Items
                Contacts.Add(LeContact)
                Liste.Items.Add(LeContact.FileAs)
            Next
            AddHandler BoutonOk.Click, AddressOf Choisi
            AddHandler Liste.DoubleClick, AddressOf Choisi
        End Sub

        Private Sub Choisi(ByVal sender As Object, ByVal e As EventArgs)
            If Liste.SelectedIndex >= 0 Then _SelectedContact = Contacts(Liste.SelectedIndex)
            Close()
        End Sub
    End Class

End Namespace
