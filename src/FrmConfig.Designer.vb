<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmConfig
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmConfig))
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.TabPageDirectX = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.RadioButtonTheme = New System.Windows.Forms.RadioButton()
        Me.RadioButtonImagePerso = New System.Windows.Forms.RadioButton()
        Me.LabelTailleMaxDefault = New System.Windows.Forms.Label()
        Me.TrackBarTailleMaxDefault = New System.Windows.Forms.TrackBar()
        Me.LabelLimiteLastCall = New System.Windows.Forms.Label()
        Me.TrackBarLastCall = New System.Windows.Forms.TrackBar()
        Me.RadioButtonTriPreNom = New System.Windows.Forms.RadioButton()
        Me.RadioButtonTriNom = New System.Windows.Forms.RadioButton()
        Me.LabelFondEcran = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TabPageLangue = New System.Windows.Forms.TabPage()
        Me.ComboBoxLangue = New System.Windows.Forms.ComboBox()
        Me.TabPageAbout = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.CheckBoxActiveSlide = New System.Windows.Forms.CheckBox()
        Me.TabControl.SuspendLayout()
        Me.TabPageDirectX.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabPageLangue.SuspendLayout()
        Me.TabPageAbout.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MenuItem1)
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "Ok"
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.TabPageDirectX)
        Me.TabControl.Controls.Add(Me.TabPageLangue)
        Me.TabControl.Controls.Add(Me.TabPageAbout)
        Me.TabControl.Location = New System.Drawing.Point(0, 0)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(240, 265)
        Me.TabControl.TabIndex = 0
        '
        'TabPageDirectX
        '
        Me.TabPageDirectX.Controls.Add(Me.CheckBoxActiveSlide)
        Me.TabPageDirectX.Controls.Add(Me.Panel1)
        Me.TabPageDirectX.Controls.Add(Me.LabelTailleMaxDefault)
        Me.TabPageDirectX.Controls.Add(Me.TrackBarTailleMaxDefault)
        Me.TabPageDirectX.Controls.Add(Me.LabelLimiteLastCall)
        Me.TabPageDirectX.Controls.Add(Me.TrackBarLastCall)
        Me.TabPageDirectX.Controls.Add(Me.RadioButtonTriPreNom)
        Me.TabPageDirectX.Controls.Add(Me.RadioButtonTriNom)
        Me.TabPageDirectX.Controls.Add(Me.LabelFondEcran)
        Me.TabPageDirectX.Controls.Add(Me.PictureBox1)
        Me.TabPageDirectX.Location = New System.Drawing.Point(0, 0)
        Me.TabPageDirectX.Name = "TabPageDirectX"
        Me.TabPageDirectX.Size = New System.Drawing.Size(240, 242)
        Me.TabPageDirectX.Text = "Affichage"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.RadioButtonTheme)
        Me.Panel1.Controls.Add(Me.RadioButtonImagePerso)
        Me.Panel1.Location = New System.Drawing.Point(84, 50)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(153, 43)
        '
        'RadioButtonTheme
        '
        Me.RadioButtonTheme.Location = New System.Drawing.Point(0, 3)
        Me.RadioButtonTheme.Name = "RadioButtonTheme"
        Me.RadioButtonTheme.Size = New System.Drawing.Size(148, 18)
        Me.RadioButtonTheme.TabIndex = 1
        Me.RadioButtonTheme.Text = "RadioButtonTheme"
        '
        'RadioButtonImagePerso
        '
        Me.RadioButtonImagePerso.Location = New System.Drawing.Point(0, 22)
        Me.RadioButtonImagePerso.Name = "RadioButtonImagePerso"
        Me.RadioButtonImagePerso.Size = New System.Drawing.Size(148, 18)
        Me.RadioButtonImagePerso.TabIndex = 0
        Me.RadioButtonImagePerso.Text = "RadioImagePerso"
        '
        'LabelTailleMaxDefault
        '
        Me.LabelTailleMaxDefault.Location = New System.Drawing.Point(3, 195)
        Me.LabelTailleMaxDefault.Name = "LabelTailleMaxDefault"
        Me.LabelTailleMaxDefault.Size = New System.Drawing.Size(224, 18)
        Me.LabelTailleMaxDefault.Text = "LabelTailleMaxDefault"
        '
        'TrackBarTailleMaxDefault
        '
        Me.TrackBarTailleMaxDefault.LargeChange = 2
        Me.TrackBarTailleMaxDefault.Location = New System.Drawing.Point(8, 216)
        Me.TrackBarTailleMaxDefault.Maximum = 92
        Me.TrackBarTailleMaxDefault.Minimum = 64
        Me.TrackBarTailleMaxDefault.Name = "TrackBarTailleMaxDefault"
        Me.TrackBarTailleMaxDefault.Size = New System.Drawing.Size(225, 16)
        Me.TrackBarTailleMaxDefault.TabIndex = 10
        Me.TrackBarTailleMaxDefault.Value = 72
        '
        'LabelLimiteLastCall
        '
        Me.LabelLimiteLastCall.Location = New System.Drawing.Point(3, 152)
        Me.LabelLimiteLastCall.Name = "LabelLimiteLastCall"
        Me.LabelLimiteLastCall.Size = New System.Drawing.Size(224, 18)
        Me.LabelLimiteLastCall.Text = "LabelLimiteLastCall"
        '
        'TrackBarLastCall
        '
        Me.TrackBarLastCall.LargeChange = 3
        Me.TrackBarLastCall.Location = New System.Drawing.Point(7, 173)
        Me.TrackBarLastCall.Maximum = 20
        Me.TrackBarLastCall.Minimum = 1
        Me.TrackBarLastCall.Name = "TrackBarLastCall"
        Me.TrackBarLastCall.Size = New System.Drawing.Size(225, 16)
        Me.TrackBarLastCall.TabIndex = 6
        Me.TrackBarLastCall.Value = 1
        '
        'RadioButtonTriPreNom
        '
        Me.RadioButtonTriPreNom.Location = New System.Drawing.Point(7, 125)
        Me.RadioButtonTriPreNom.Name = "RadioButtonTriPreNom"
        Me.RadioButtonTriPreNom.Size = New System.Drawing.Size(193, 15)
        Me.RadioButtonTriPreNom.TabIndex = 3
        Me.RadioButtonTriPreNom.Text = "RadioButtonTriPreNom"
        '
        'RadioButtonTriNom
        '
        Me.RadioButtonTriNom.Location = New System.Drawing.Point(7, 104)
        Me.RadioButtonTriNom.Name = "RadioButtonTriNom"
        Me.RadioButtonTriNom.Size = New System.Drawing.Size(193, 15)
        Me.RadioButtonTriNom.TabIndex = 2
        Me.RadioButtonTriNom.Text = "RadioButtonTriNom"
        '
        'LabelFondEcran
        '
        Me.LabelFondEcran.Location = New System.Drawing.Point(84, 28)
        Me.LabelFondEcran.Name = "LabelFondEcran"
        Me.LabelFondEcran.Size = New System.Drawing.Size(144, 19)
        Me.LabelFondEcran.Text = "Label1"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(8, 28)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(70, 70)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'TabPageLangue
        '
        Me.TabPageLangue.Controls.Add(Me.ComboBoxLangue)
        Me.TabPageLangue.Location = New System.Drawing.Point(0, 0)
        Me.TabPageLangue.Name = "TabPageLangue"
        Me.TabPageLangue.Size = New System.Drawing.Size(232, 239)
        Me.TabPageLangue.Text = "Langue"
        '
        'ComboBoxLangue
        '
        Me.ComboBoxLangue.Location = New System.Drawing.Point(47, 27)
        Me.ComboBoxLangue.Name = "ComboBoxLangue"
        Me.ComboBoxLangue.Size = New System.Drawing.Size(158, 22)
        Me.ComboBoxLangue.TabIndex = 1
        '
        'TabPageAbout
        '
        Me.TabPageAbout.Controls.Add(Me.Label1)
        Me.TabPageAbout.Controls.Add(Me.LabelVersion)
        Me.TabPageAbout.Controls.Add(Me.PictureBox2)
        Me.TabPageAbout.Location = New System.Drawing.Point(0, 0)
        Me.TabPageAbout.Name = "TabPageAbout"
        Me.TabPageAbout.Size = New System.Drawing.Size(232, 239)
        Me.TabPageAbout.Text = "About"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(48, 39)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(185, 29)
        Me.Label1.Text = "Paul Durand" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "www.mobile-dev.example"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabelVersion
        '
        Me.LabelVersion.Location = New System.Drawing.Point(48, 10)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(185, 29)
        Me.LabelVersion.Text = "LabelVersion"
        Me.LabelVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(7, 7)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(33, 33)
        '
        'CheckBoxActiveSlide
        '
        Me.CheckBoxActiveSlide.Location = New System.Drawing.Point(8, 5)
        Me.CheckBoxActiveSlide.Name = "CheckBoxActiveSlide"
        Me.CheckBoxActiveSlide.Size = New System.Drawing.Size(218, 17)
        Me.CheckBoxActiveSlide.TabIndex = 14
        Me.CheckBoxActiveSlide.Text = "CheckBoxActiveSlide"
        '
        'FrmConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.TabControl)
        Me.Menu = Me.mainMenu1
        Me.Name = "FrmConfig"
        Me.Text = "TouchCaller"
        Me.TabControl.ResumeLayout(False)
        Me.TabPageDirectX.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TabPageLangue.ResumeLayout(False)
        Me.TabPageAbout.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPageDirectX As System.Windows.Forms.TabPage
    Friend WithEvents TabPageAbout As System.Windows.Forms.TabPage
    Friend WithEvents LabelFondEcran As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents RadioButtonTriPreNom As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonTriNom As System.Windows.Forms.RadioButton
    Friend WithEvents LabelLimiteLastCall As System.Windows.Forms.Label
    Friend WithEvents TrackBarLastCall As System.Windows.Forms.TrackBar
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPageLangue As System.Windows.Forms.TabPage
    Friend WithEvents ComboBoxLangue As System.Windows.Forms.ComboBox
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents LabelTailleMaxDefault As System.Windows.Forms.Label
    Friend WithEvents TrackBarTailleMaxDefault As System.Windows.Forms.TrackBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents RadioButtonTheme As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonImagePerso As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxActiveSlide As System.Windows.Forms.CheckBox
End Class
