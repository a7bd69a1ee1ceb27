' Settings form that copies program-wide values (name sort order, recent-call limit, contact image
' size, slide option, language and background image) into its controls on load, and writes them
' back as the user edits. Change handlers only store values once Load has finished and set
' Chargee. Closing stores the sort order, call limit, image size and slide option again.
' Background changes replace the ImFond bitmap and save the chosen path through SaveConfig.
Imports Microsoft.WindowsMobile
Imports Microsoft.WindowsMobile.Forms
Imports Microsoft.Win32
Imports Microsoft.WindowsMobile.Pocketoutlook
Imports System.IO
Imports System.Runtime.InteropServices
Imports TouchCallerLib

Public Class FrmConfig
    ''' <summary>
    ''' Stays False while Load fills the controls, so ValueChanged and SelectedIndexChanged events
    ''' raised by that filling do not write settings back. It is set True only at the end of Load.
    ''' </summary>
    Private Chargee As Boolean
    Private LangueSelect As Integer

    Private Sub FrmConfig_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' ConditionPrecedenteAlpha is set to Version only when the sort choice differs from the
        ' stored one, which is checked before TriParNom is overwritten below.
        If Not TriParNom = RadioButtonTriNom.Checked Then
            ConditionPrecedenteAlpha = Version
        End If

        TriParNom = RadioButtonTriNom.Checked

        ' The slider's maximum position means no limit and is stored as 10000. Any lower position
        ' is stored as is; for example, 49 is stored as 49.
        If TrackBarLastCall.Value >= TrackBarLastCall.Maximum Then
            LimiteLastCall = 10000
        Else
            LimiteLastCall = TrackBarLastCall.Value
        End If

        TailleMaxDefault = TrackBarTailleMaxDefault.Value
        ActiveSlide = CheckBoxActiveSlide.Checked
    End Sub 'FrmConfig_Closing


    Private Sub FrmConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CheckBoxActiveSlide.Checked = ActiveSlide
        ' The range must be set before TailleMaxDefault is assigned below, because a TrackBar
        ' rejects a value above its Maximum. VGA screens get double the range and step (184/4
        ' against 92/2).
        If IsVGA() Then
            TrackBarTailleMaxDefault.Maximum = 184
            TrackBarTailleMaxDefault.LargeChange = 4
        Else
            TrackBarTailleMaxDefault.Maximum = 92
            TrackBarTailleMaxDefault.LargeChange = 2
        End If

        PictureBox1.Image = ImFond
        Select Case TriParNom
            Case False
                RadioButtonTriPreNom.Checked = True
            Case True
                RadioButtonTriNom.Checked = True
        End Select

        ' This reverses the mapping in Closing: a stored 10000, or any value at or above Maximum,
        ' puts the slider at its last position.
        If LimiteLastCall >= TrackBarLastCall.Maximum Then
            TrackBarLastCall.Value = TrackBarLastCall.Maximum
        Else
            TrackBarLastCall.Value = LimiteLastCall
        End If

        LabelVersion.Text = Version
        TrackBarTailleMaxDefault.Value = TailleMaxDefault
        ' Called while Chargee is still False, so selecting the current language does not reassign
        ' LangueTrad.
        ChargeLangue()
        Traduction()
        If FileEcranToday() <> "" Then
            RadioButtonTheme.Enabled = True
        Else
            RadioButtonTheme.Enabled = False
        End If
        ' Checking RadioButtonTheme here raises its CheckedChanged handler, which does not test
        ' Chargee, so it reloads the image and saves the path during Load.
        If FileImFond = FileEcranToday() Then
            RadioButtonImagePerso.Checked = False
            RadioButtonTheme.Checked = True
        Else
            RadioButtonTheme.Checked = False
            RadioButtonImagePerso.Checked = True
        End If

        Chargee = True
    End Sub 'FrmConfig_Load


    ''' <summary>
    ''' NumLigne counts list positions so that the entry equal to LangueTrad becomes selected. If no
    ''' entry matches, nothing is selected.
    ''' </summary>
    Private Sub ChargeLangue()
        Dim NumLigne As Integer
        Me.ComboBoxLangue.Items.Clear()

        For Each Langue As String In TradLangDispo()
            Me.ComboBoxLangue.Items.Add(Langue)

            If Langue = LangueTrad Then
                LangueSelect = NumLigne
                Me.ComboBoxLangue.SelectedIndex = LangueSelect
                DoEvents()
            End If

            NumLigne += 1

        Next

    End Sub


    Private Sub Traduction()
        Me.TabPageDirectX.Text = Trad("Affichage")
        Me.LabelFondEcran.Text = Trad("Fond d'écran")
        Me.RadioButtonTriPreNom.Text = Trad("Tri par Prénom")
        Me.RadioButtonTriNom.Text = Trad("Tri par Nom")
        ' The same maximum-means-unlimited rule as the slider handler, applied to the stored
        ' value.
        If LimiteLastCall < TrackBarLastCall.Maximum Then
            Me.LabelLimiteLastCall.Text = Trad("Nombre derniers appels") + ":" + LimiteLastCall.ToString
        Else
            Me.LabelLimiteLastCall.Text = Trad("Nombre derniers appels") + ":" + Trad("Pas de limite")
        End If
        Me.LabelTailleMaxDefault.Text = Trad("Taille Images Contacts") + ":" + TailleMaxDefault.ToString
        Me.TabPageAbout.Text = Trad("A Propos")
        Me.TabPageLangue.Text = Trad("Langue")
        Me.RadioButtonImagePerso.Text = Trad("Autres")
        Me.RadioButtonTheme.Text = Trad("Thème")
        Me.CheckBoxActiveSlide.Text = Trad("Active Slide")
    End Sub


    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        ' The picker opens only when the custom image option is chosen. A cancelled dialog (empty
        ' FileName) or a missing file changes nothing.
        If RadioButtonImagePerso.Checked Then
            Dim Selecteur As New SelectPictureDialog

            Selecteur.CameraAccess = True
            Selecteur.ShowDialog()

            If Selecteur.FileName <> "" Then
                If File.Exists(Selecteur.FileName) Then
                    Try
                        ' The new bitmap is loaded first, then the image is detached from the
                        ' PictureBox before the bitmap it shows is disposed; a file that cannot
                        ' be loaded keeps the background and its setting.
                        Dim LeFond As New Bitmap(Selecteur.FileName)
                        PictureBox1.Image = Nothing
                        ImFond.Dispose()
                        ImFond = LeFond
                        PictureBox1.Image = ImFond
                        FileImFond = Selecteur.FileName
                        SaveConfig(FileImFond, "FileImFond")
                    Catch ex As Exception
                    End Try
                End If
            End If

            Selecteur.Dispose()
        End If

    End Sub


    Private Sub TrackBarLastCall_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBarLastCall.ValueChanged
        ' The label follows the slider at all times, but the setting is written only after
        ' loading.
        If TrackBarLastCall.Value < TrackBarLastCall.Maximum Then
            LabelLimiteLastCall.Text = Trad("Nombre derniers appels") + ":" + TrackBarLastCall.Value.ToString
        Else
            LabelLimiteLastCall.Text = Trad("Nombre derniers appels") + ":" + Trad("Pas de limite")
        End If

        If Not Chargee Then Exit Sub
        If TrackBarLastCall.Value >= TrackBarLastCall.Maximum Then
            LimiteLastCall = 10000
        Else
            LimiteLastCall = TrackBarLastCall.Value
        End If
    End Sub


    Private Sub ComboBoxLangue_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxLangue.SelectedIndexChanged
        If Chargee Then
            ' Retranslates the captions at once so that the form shows the new language without
            ' reopening.
            LangueTrad = ComboBoxLangue.Items(ComboBoxLangue.SelectedIndex)
            Traduction()
        End If
    End Sub


    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Me.Close()
    End Sub

    Private Sub TrackBarTailleMaxDefault_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBarTailleMaxDefault.ValueChanged
        LabelTailleMaxDefault.Text = Trad("Taille Images Contacts") + ":" + TrackBarTailleMaxDefault.Value.ToString
        If Chargee Then
            TailleMaxDefault = TrackBarTailleMaxDefault.Value
        End If
    End Sub

    Private Sub RadioButtonTheme_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonTheme.CheckedChanged
        ' This runs on both checking and unchecking, and each time resets FileImFond to the theme
        ' path and saves it.
        FileImFond = FileEcranToday()
        SaveConfig(FileImFond, "FileImFond")

        ' The old bitmap is detached from the PictureBox before being disposed, so the control
        ' never holds a disposed image.
        If File.Exists(FileImFond) Then
            Try
                PictureBox1.Image = Nothing
                ImFond.Dispose()
                ImFond = New Bitmap(FileImFond)
                PictureBox1.Image = ImFond
            Catch ex As Exception
            End Try
        End If
    End Sub
End Class
