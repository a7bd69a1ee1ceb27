' Main touch screen of the program. It shows one board at a time, chosen by the string
' AfficheQuoi, by drawing a prebuilt image at an offset. Finger drags change that offset, a fast
' drag leaves a slowing glide, and short taps are tested against the rectangle arrays kept for
' each board. Loading runs in two stages: Load starts it, the first Paint shows the splash and
' runs SuiteChargement once, and the input handlers and the timer do nothing until Charge is set.
' Moving between boards goes through AnimDirectX, which crops the old and new screens onto two
' perpendicular textured quads and turns them with Direct3D. If Direct3D fails to start or renders
' fewer than three frames during a turn, DirectXOk is cleared and later moves between boards
' happen without animation. HiResTimer is shared by drag speed, flick, zoom and turn timing, so
' each of these resets it before use.
Imports Microsoft.WindowsMobile.DirectX
Imports Microsoft.WindowsMobile.DirectX.Direct3D

Public Class FrmMain

    ''' <summary>
    ''' Every on-screen draw in this form, from input handlers as well as from Paint, goes through
    ''' this surface instead of the Graphics of a PaintEventArgs. Resize replaces it with a surface
    ''' of the new size.
    ''' </summary>
    Dim GFXMain As Graphics = Me.CreateGraphics
    ''' <summary>
    ''' Scroll offset of the Contacts board image. ReDraw keeps each offset between the negative
    ''' overflow of the image and 0, so the board's edges never come inside the screen.
    ''' </summary>
    Dim PosX As Integer, PosY As Integer
    ''' <summary>
    ''' Favoris, Derniers Appels and PlancheInfo each have their own offset pair, so every board
    ''' keeps its scroll position while another board is shown.
    ''' </summary>
    Dim PosXFav As Integer, PosYFav As Integer
    Dim PosXLastCall As Integer, PosYLastCall As Integer
    Dim PosXInfo As Integer, PosYInfo As Integer
    ''' <summary>
    ''' Touch point minus board offset, taken at MouseDown; MouseMove subtracts it from each new
    ''' touch point so the board follows the finger. Example: board at PosY -100, finger down at y
    ''' 50 gives PosYPre 150; finger at y 80 then gives PosY -70.
    ''' </summary>
    Dim PosXPre As Integer, PosYPre As Integer
    ''' <summary>
    ''' Number of MouseMove events with a button held since the last MouseDown. MouseUp compares it
    ''' with SensTouch: more moves means a drag with glide, fewer means a tap, and exactly SensTouch
    ''' means neither.
    ''' </summary>
    Dim CountMove As Integer
    ''' <summary>
    ''' Latest touch point and the one before it, used by MouseMove to measure finger speed between
    ''' two events.
    ''' </summary>
    Dim DistanceX As Integer, DistanceY As Integer
    Dim DistanceXPre As Integer, DistanceYpre As Integer
    ''' <summary>
    ''' VitesseX/Y is the speed of the latest move. The Final values keep the last non-zero speed,
    ''' so a last event with no movement does not cancel the glide.
    ''' </summary>
    Dim VitesseX As Integer, VitesseY As Integer
    Dim VitesseXFinal As Integer, VitesseYFinal As Integer
    ''' <summary>
    ''' Pen reused by DrawDoigt, which resets its width and colour on every use.
    ''' </summary>
    Dim LePen As New Pen(Color.Green)
    ''' <summary>
    ''' Set only at the end of SuiteChargement; until then Paint shows the splash and the mouse, key
    ''' and timer handlers return without doing anything.
    ''' </summary>
    Dim Charge As Boolean
    ''' <summary>
    ''' FrmMain_Closing cancels every close while this is False; only MouseQuitter sets it.
    ''' </summary>
    Dim AutoriseClose As Boolean
    ''' <summary>
    ''' Makes AnimSplash play the splash-to-board turn once only.
    ''' </summary>
    Dim AfficheSplash As Boolean
    ''' <summary>
    ''' Persisted through LoadConfig/SaveConfig, so the message that Direct3D is unavailable appears
    ''' once, on the first run where it fails.
    ''' </summary>
    Dim MessageInfo As Boolean
    ''' <summary>
    ''' Makes the first Paint that sees Charge still False the only one to start SuiteChargement.
    ''' </summary>
    Dim SuiteChargementOk As Boolean = False

    '#### DirectX ########
    Private DeviceForm As Microsoft.WindowsMobile.DirectX.Direct3D.Device = Nothing
    ''' <summary>
    ''' VBuffer holds the flat quad textured with ImDirectXGauche; VBuffer2 holds the quad standing
    ''' at right angles to it, textured with ImDirectXDroite. Both are rebuilt for each turn,
    ''' because their sizes come from the images.
    ''' </summary>
    Private VBuffer As VertexBuffer = Nothing
    Private VBuffer2 As VertexBuffer = Nothing
    Private TextureImage As Texture = Nothing
    Private TextureImage2 As Texture = Nothing
    ''' <summary>
    ''' Presentation settings filled in by InitializeGraphics and kept for the life of the form.
    ''' </summary>
    Private PParameters As New PresentParameters

    ''' <summary>
    ''' Camera eye and look-at point for SetupMatrices; Anim sets them before every turn and moves
    ''' PosZCam frame by frame.
    ''' </summary>
    Dim PosXCam As Single, PosYCam As Single, PosZCam As Single
    Dim PosXTarget As Single, PosYTarget As Single, PosZTarget As Single
    ''' <summary>
    ''' Rotation of both quads around the Y axis, in whole degrees. Anim moves it between 90 and
    ''' 180, and Render uses it to choose which quad to draw first.
    ''' </summary>
    Dim Angle As Integer


    ''' <summary>
    ''' The two images turned by a transition. GenereDirectX sets them and AnimDirectX disposes them
    ''' after the turn. OnCreateVertexBuffer reads their sizes, so they must hold images before any
    ''' device call.
    ''' </summary>
    Dim ImDirectXGauche As Image
    Dim ImDirectXDroite As Image
    ''' <summary>
    ''' Direction of the current turn, set by AnimDirectX; GenereDirectX reads it to decide which
    ''' image goes on which quad.
    ''' </summary>
    Dim SensDirectX As Boolean = True


    ''' <summary>
    ''' Blocks every close, including the system close button, unless MouseQuitter has set
    ''' AutoriseClose first.
    ''' </summary>
    Private Sub FrmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not AutoriseClose Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' First loading stage; the heavy work waits in SuiteChargement until the first Paint, so the
    ''' splash can be seen in the meantime.
    ''' </summary>
    Private Sub FrmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PreInitProg()
        LoadImageFondEcran()
    End Sub

    ''' <summary>
    ''' Second loading stage, started once from FrmMain_Paint after the splash is on screen; setting
    ''' Charge at its end turns on input and normal painting.
    ''' </summary>
    Private Sub SuiteChargement()
        InitProg()
        LoadImageTelephone()

        ' OnCreateVertexBuffer reads the width and height of ImDirectXGauche and ImDirectXDroite,
        ' so both must hold an image before InitializeGraphics creates the device. Here both
        ' fields refer to the same clone.
        ImDirectXGauche = ImOk.Clone
        ImDirectXDroite = ImDirectXGauche
        DirectXOk = InitializeGraphics()

        ' The stored value is read with the current value as default. The warning appears only
        ' when it has never been shown and Direct3D failed, and is then saved as shown.
        MessageInfo = LoadConfig(MessageInfo, "MessageInfo")
        If Not MessageInfo Then
            If Not DirectXOk Then
                MessageBox.Show(Trad("Ne peut initialiser Direct3D") & RetourLigne & Trad("Les animations seront déactivées") & " :-(" & RetourLigne & "PECALLER " & Version)
                MessageInfo = True
                SaveConfig(MessageInfo, "MessageInfo")
            End If
        End If
        ' Draws the first board before Charge is set; AnimSplash inside ReDraw then plays the turn
        ' from the splash image to that board.
        ReDraw()
        Charge = True
    End Sub

    ''' <summary>
    ''' Once loading is done, every repaint frees the splash image if it still exists and redraws
    ''' the current board.
    ''' </summary>
    Private Sub FrmMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        If Charge Then
            If ImSplash IsNot Nothing Then
                ImSplash.Dispose()
                ImSplash = Nothing
            End If
            ReDraw()
        Else
            ' The splash is drawn straight onto GFXMain before the long SuiteChargement runs, so
            ' the user sees it while loading goes on.
            Splash()
            GFXMain.DrawImage(ImSplash, 0, 0)
            DoEvents()
            ' The flag is set only after SuiteChargement returns.
            If Not SuiteChargementOk Then
                SuiteChargement()
                SuiteChargementOk = True
            End If
        End If

    End Sub

    Private Sub FrmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' A new surface of the form's new size for every draw.
        GFXMain = Me.CreateGraphics
        If Charge Then ReDraw()
    End Sub

    ''' <summary>
    ''' Draws the board named by AfficheQuoi. Before drawing, it clamps that board's offset to the
    ''' image size, so scrolling, gliding and arrow keys can all write any offset and leave the
    ''' bounds to this method. A board whose image is missing is built first, and the method then
    ''' calls itself again.
    ''' </summary>
    Private Sub ReDraw()
        Dim OnMetUnBoolean As Boolean
        If Me.Visible Then Me.Visible = Me.Visible
        If Me.TopMost Then OnMetUnBoolean = OnMetUnBoolean

        Select Case AfficheQuoi
            Case "Contacts"
                If InfoPlancheContactAlpha.Image IsNot Nothing Then
                    Dim H As Integer = InfoPlancheContactAlpha.Image.Height
                    ' H is the image height, but never less than the working area height plus
                    ' PasBarre; PosY is then kept between -H + area + PasBarre and 0. Example:
                    ' image 1000, area 300, PasBarre 20 gives a range of -680 to 0. An image
                    ' shorter than area + PasBarre gets a range of 0 to 0, so it cannot scroll.
                    If H < Screen.PrimaryScreen.WorkingArea.Height + PasBarre Then H = Screen.PrimaryScreen.WorkingArea.Height + PasBarre
                    If PosY > 0 Then PosY = 0
                    If PosY < -H + Screen.PrimaryScreen.WorkingArea.Height + PasBarre Then PosY = -H + Screen.PrimaryScreen.WorkingArea.Height + PasBarre
                    Dim W As Integer = InfoPlancheContactAlpha.Image.Width
                    ' Same clamp across: the offset stays between screen width minus image width
                    ' and 0, and is fixed at 0 when the image is narrower than the screen.
                    If W < Screen.PrimaryScreen.WorkingArea.Width Then W = Screen.PrimaryScreen.WorkingArea.Width
                    If PosX > 0 Then PosX = 0
                    If PosX < -W + Screen.PrimaryScreen.WorkingArea.Width Then PosX = -W + Screen.PrimaryScreen.WorkingArea.Width
                    ' On the first board drawn after loading, this plays the turn from the splash
                    ' once; after that it does nothing.
                    AnimSplash()
                    GFXMain.DrawImage(InfoPlancheContactAlpha.Image, PosX, PosY)
                Else
                    ' The board image does not exist yet, so it is built from the contacts
                    ' filtered by the current letter; the recursive call then draws it.
                    PlancheContactAlpha(FiltreContactsOutlook(AlphaEnCours))
                    ReDraw()
                End If
            Case "Favoris"
                If InfoPlancheContactFavoris.Image IsNot Nothing Then
                    Dim H As Integer = InfoPlancheContactFavoris.Image.Height
                    If H < Screen.PrimaryScreen.WorkingArea.Height + PasBarre Then H = Screen.PrimaryScreen.WorkingArea.Height + PasBarre
                    If PosYFav > 0 Then PosYFav = 0
                    If PosYFav < -H + Screen.PrimaryScreen.WorkingArea.Height + PasBarre Then PosYFav = -H + Screen.PrimaryScreen.WorkingArea.Height + PasBarre
                    Dim W As Integer = InfoPlancheContactFavoris.Image.Width
                    If W < Screen.PrimaryScreen.WorkingArea.Width Then W = Screen.PrimaryScreen.WorkingArea.Width
                    If PosXFav > 0 Then PosXFav = 0
                    If PosXFav < -W + Screen.PrimaryScreen.WorkingArea.Width Then PosXFav = -W + Screen.PrimaryScreen.WorkingArea.Width
                    AnimSplash()
                    GFXMain.DrawImage(InfoPlancheContactFavoris.Image, PosXFav, PosYFav)
                Else
                    ' The Favoris board is built from the favourites filter, then drawn by the
                    ' recursive call.
                    PlancheContactFavoris(FiltreOutlookFavoris())
                    ReDraw()
                End If
            Case "Derniers Appels"
                If InfoPlancheLastCall.Image IsNot Nothing Then
                    Dim H As Integer = InfoPlancheLastCall.Image.Height
                    If H < Screen.PrimaryScreen.WorkingArea.Height + PasBarre Then H = Screen.PrimaryScreen.WorkingArea.Height + PasBarre
                    If PosYLastCall > 0 Then PosYLastCall = 0
                    If PosYLastCall < -H + Screen.PrimaryScreen.WorkingArea.Height + PasBarre Then PosYLastCall = -H + Screen.PrimaryScreen.WorkingArea.Height + PasBarre
                    Dim W As Integer = InfoPlancheLastCall.Image.Width
                    If W < Screen.PrimaryScreen.WorkingArea.Width Then W = Screen.PrimaryScreen.WorkingArea.Width
                    If PosXLastCall > 0 Then PosXLastCall = 0
                    If PosXLastCall < -W + Screen.PrimaryScreen.WorkingArea.Width Then PosXLastCall = -W + Screen.PrimaryScreen.WorkingArea.Width
                    AnimSplash()
                    GFXMain.DrawImage(InfoPlancheLastCall.Image, PosXLastCall, PosYLastCall)
                Else
                    ' The last-calls board is built, then drawn by the recursive call.
                    PlancheContactPhotoLastCall()
                    ReDraw()
                End If
            ' While CreationImageContatEncours is set, the contact screen is shown as a zoom.
            ' Frames are rebuilt with a coefficient that falls from ModDessin.CoeffCentreBase
            ' toward 1, each step scaled by the time read from HiResTimer. Example: 0.5 timer
            ' units with DureeRequise 4.5 lowers the coefficient by 0.2 × 0.5 × 1 = 0.1.
            Case "UnContact"
                Dim CoeffImageOk As Double
                If CreationImageContatEncours Then
                    CoeffImageOk = ModDessin.CoeffCentreBase
                    HiResTimer.Start()
                    HiResTimer.Reset()
                    ' Temporary images left by an earlier build are released before
                    ' CreationImageContact fills them again.
                    If ImPictureTempoCreationImageContact IsNot Nothing Then
                        ImPictureTempoCreationImageContact.Dispose()
                        ImPictureTempoCreationImageContact = Nothing
                    End If
                    If ImPictureTempoCreationImageContact2 IsNot Nothing Then
                        ImPictureTempoCreationImageContact2.Dispose()
                        ImPictureTempoCreationImageContact2 = Nothing
                    End If
                    If ImCreationImageContact IsNot Nothing Then
                        ImCreationImageContact.Dispose()
                        ImCreationImageContact = Nothing
                    End If
                    While CoeffImageOk > 1
                        CreationImageContact(CoeffImageOk)
                        Dim TpsRecup As Double = HiResTimer.GetElapsedTime
                        If ImCreationImageContact IsNot Nothing Then GFXMain.DrawImage(ImCreationImageContact, 0, 0)
                        CoeffImageOk -= (0.2 * (TpsRecup * (4.5 / ModTouchCaller.DureeRequise)))
                    End While
                    ' The loop stops as soon as the coefficient drops to 1 or below, so the last
                    ' frame is drawn at exactly 1 to land on the final layout.
                    CreationImageContact(1)
                    If ImCreationImageContact IsNot Nothing Then GFXMain.DrawImage(ImCreationImageContact, 0, 0)
                    ' The temporary images are released after the last frame; this step expects
                    ' CreationImageContact to have filled both of them.
                    ImPictureTempoCreationImageContact.Dispose()
                    ImPictureTempoCreationImageContact = Nothing
                    ImPictureTempoCreationImageContact2.Dispose()
                    ImPictureTempoCreationImageContact2 = Nothing
                    HiResTimer.StopTimer()
                Else
                    ' Without the zoom flag, the contact screen already built is simply drawn
                    ' again.
                    If ImCreationImageContact IsNot Nothing Then
                        GFXMain.DrawImage(ImCreationImageContact, 0, 0)
                    End If
                End If
            ' The letter board fills the screen and does not scroll, so it is drawn at the origin.
            Case "PlancheAlpha"
                If PlancheAlpha.Image IsNot Nothing Then
                    GFXMain.DrawImage(PlancheAlpha.Image, 0, 0)
                End If
            ' Same clamping as the other scrolling boards; this board has no AnimSplash call and
            ' is not rebuilt when its image is missing.
            Case "PlancheInfo"
                If ImPlancheInfoByOid IsNot Nothing Then
                    Dim H As Integer = ImPlancheInfoByOid.Height
                    If H < Screen.PrimaryScreen.WorkingArea.Height + PasBarre Then H = Screen.PrimaryScreen.WorkingArea.Height + PasBarre
                    If PosYInfo > 0 Then PosYInfo = 0
                    If PosYInfo < -H + Screen.PrimaryScreen.WorkingArea.Height + PasBarre Then PosYInfo = -H + Screen.PrimaryScreen.WorkingArea.Height + PasBarre
                    Dim W As Integer = ImPlancheInfoByOid.Width
                    If W < Screen.PrimaryScreen.WorkingArea.Width Then W = Screen.PrimaryScreen.WorkingArea.Width
                    If PosXInfo > 0 Then PosXInfo = 0
                    If PosXInfo < -W + Screen.PrimaryScreen.WorkingArea.Width Then PosXInfo = -W + Screen.PrimaryScreen.WorkingArea.Width
                    GFXMain.DrawImage(ImPlancheInfoByOid, PosXInfo, PosYInfo)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Begins a touch. It stores the start point for speed measurement, restarts the shared timer,
    ''' and sets PlancheContactPhotoLastCallEnCours so Timer1_Tick skips its refresh while a finger
    ''' is down.
    ''' </summary>
    Private Sub FrmMain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If Charge Then
            DistanceXPre = e.X
            DistanceYpre = e.Y
            HiResTimer.Start()
            HiResTimer.Reset()
            PlancheContactPhotoLastCallEnCours = True
            Select Case AfficheQuoi
                Case "Contacts"
                    ' Stores finger position minus current offset for the board on screen; the
                    ' letter board and the contact screen do not scroll, so they store nothing.
                    PosYPre = e.Y - PosY
                    PosXPre = e.X - PosX
                Case "Favoris"
                    PosYPre = e.Y - PosYFav
                    PosXPre = e.X - PosXFav
                Case "Derniers Appels"
                    PosYPre = e.Y - PosYLastCall
                    PosXPre = e.X - PosXLastCall
                Case "PlancheInfo"
                    PosYPre = e.Y - PosYInfo
                    PosXPre = e.X - PosXInfo
            End Select
            ' Each touch starts counting moves from zero, so a new touch is always judged again as
            ' a tap or a drag.
            CountMove = 0
        End If
    End Sub

    Private Sub FrmMain_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Only a finger on the screen moves the board; a pointer passing over it does not.
        If Charge And e.Button <> MouseButtons.None Then
            ' The active board's offset follows the finger, and every move redraws it; ReDraw
            ' clamps the offset.
            Select Case AfficheQuoi
                Case "Contacts"
                    PosY = e.Y - PosYPre
                    PosX = e.X - PosXPre
                    CountMove += 1
                    ReDraw()
                Case "Favoris"
                    PosYFav = e.Y - PosYPre
                    PosXFav = e.X - PosXPre
                    CountMove += 1
                    ReDraw()
                Case "Derniers Appels"
                    PosYLastCall = e.Y - PosYPre
                    PosXLastCall = e.X - PosXPre
                    CountMove += 1
                    ReDraw()
                Case "PlancheInfo"
                    PosYInfo = e.Y - PosYPre
                    PosXInfo = e.X - PosXPre
                    CountMove += 1
                    ReDraw()
            End Select
            ' Speed is the pixels moved since the previous event divided by the time since then.
            ' The result is stored as an Integer, so it is rounded. Example: 30 px in 0.05 units
            ' gives a speed of 600.
            DistanceX = e.X
            DistanceY = e.Y
            Dim TpsRecup As Double = HiResTimer.GetElapsedTime
            HiResTimer.StopTimer()
            VitesseX = (DistanceX - DistanceXPre) / TpsRecup
            VitesseY = (DistanceY - DistanceYpre) / TpsRecup
            ' A last event at the same point gives speed 0, which would cancel the glide, so only
            ' non-zero speeds are kept.
            If VitesseX <> 0 Then VitesseXFinal = VitesseX
            If VitesseY <> 0 Then VitesseYFinal = VitesseY
            DistanceXPre = DistanceX
            DistanceYpre = DistanceY
            ' The timer restarts so the next MouseMove measures only its own interval.
            HiResTimer.Start()
            HiResTimer.Reset()
        End If
    End Sub

    ''' <summary>
    ''' Ends a touch in two phases. First, a drag longer than SensTouch glides on with falling speed
    ''' when ActiveSlide is on. Then, for a tap, the touch point is tested against the rectangles of
    ''' the board on screen, and the action found runs.
    ''' </summary>
    Private Sub FrmMain_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        If Charge Then
            If ActiveSlide Then
                Dim delai As Integer = 100
                Dim Increment As Integer = 40
                Dim Etape As Integer
                Dim LeX As Integer, LeY As Integer
                HiResTimer.StopTimer()
                ' Each glide step adds speed/delai to the offset; delai starts at 100 and grows by
                ' 40 per step, so the steps get smaller. Example: speed 1500 moves 15 px first,
                ' and the glide stops after 73 steps when delai reaches 3020 and 1500/3020 rounds
                ' to 0. There are at most 151 steps in any case.
                If CountMove > SensTouch Then
                    For Etape = 0 To 150
                        Select Case AfficheQuoi
                            Case "Contacts"
                                PosY = PosY + (VitesseYFinal / delai)
                                PosX = PosX + (VitesseXFinal / delai)
                                delai += Increment
                                ReDraw()
                            Case "Favoris"
                                PosYFav = PosYFav + (VitesseYFinal / delai)
                                PosXFav = PosXFav + (VitesseXFinal / delai)
                                delai += Increment
                                ReDraw()
                            Case "Derniers Appels"
                                PosYLastCall = PosYLastCall + (VitesseYFinal / delai)
                                PosXLastCall = PosXLastCall + (VitesseXFinal / delai)
                                delai += Increment
                                ReDraw()
                            Case "PlancheInfo"
                                PosYInfo = PosYInfo + (VitesseYFinal / delai)
                                PosXInfo = PosXInfo + (VitesseXFinal / delai)
                                delai += Increment
                                ReDraw()
                        End Select
                        ' LeX and LeY hold the next steps. The stop test uses whichever axis is
                        ' moving faster.
                        LeX = Math.Abs(VitesseXFinal) / delai
                        LeY = Math.Abs(VitesseYFinal) / delai
                        If LeX > LeY Then
                            If LeX < 1 Then Exit For
                        Else
                            If LeY < 1 Then Exit For
                        End If
                    Next
                End If
            End If

            ' The finger is up, so Timer1_Tick may refresh the last-calls board again.
            PlancheContactPhotoLastCallEnCours = False
            Dim I As Integer
            Select Case AfficheQuoi
                Case "Contacts"
                    ' Only a tap is hit-tested. The screen point becomes a board point by
                    ' subtracting the offset, which is never positive. Example: PosY -200 and a
                    ' tap at y 50 gives board y 250.
                    If CountMove < SensTouch Then
                        Dim LeX As Integer = -PosX + e.X
                        Dim LeY As Integer = -PosY + e.Y
                        OidSelectionne = 0
                        For I = 0 To InfoPlancheContactAlpha.PosX.GetUpperBound(0)
                            ' Bounds are strict, so a tap exactly on a rectangle's edge matches
                            ' nothing.
                            If LeX > InfoPlancheContactAlpha.PosX(I) And LeX < InfoPlancheContactAlpha.PosX(I) + InfoPlancheContactAlpha.Width(I) Then
                                If LeY > InfoPlancheContactAlpha.PosY(I) And LeY < InfoPlancheContactAlpha.PosY(I) + InfoPlancheContactAlpha.Height(I) Then
                                    ' Entries with Oid 0 are buttons, told apart by their Nom; any
                                    ' other Oid is a contact.
                                    If InfoPlancheContactAlpha.Oid(I) = 0 Then
                                        Select Case InfoPlancheContactAlpha.Nom(I)
                                            Case "Quitter"
                                                DrawDoigt(e.X, e.Y)
                                                MouseQuitter()
                                                Exit Sub
                                            Case "Alphabet"
                                                DrawDoigt(e.X, e.Y)
                                                MouseAlphabet()
                                                ' MouseAlphabet has already set AfficheQuoi to
                                                ' PlancheAlpha, so the turn runs from Contacts to
                                                ' the letter board.
                                                AnimDirectX("Contacts", AfficheQuoi)
                                                ReDraw()
                                                Exit Sub
                                            Case "Favoris"
                                                DrawDoigt(e.X, e.Y)
                                                AfficheQuoi = "Favoris"
                                                PlancheContactFavoris(FiltreOutlookFavoris())
                                                AnimDirectX("Contacts", AfficheQuoi)
                                                ReDraw()
                                                Exit Sub
                                            Case "Derniers Appels"
                                                DrawDoigt(e.X, e.Y)
                                                ' Timer1 is turned on when the last-calls board is
                                                ' first opened, so it keeps refreshing that list
                                                ' from then on.
                                                Timer1.Enabled = True
                                                PlancheContactPhotoLastCall()
                                                AfficheQuoi = "Derniers Appels"
                                                AnimDirectX("Contacts", AfficheQuoi)
                                                ReDraw()
                                                Exit Sub
                                            Case "Config"
                                                DrawDoigt(e.X, e.Y)
                                                MouseConfig()
                                                Exit Sub
                                            Case "Cherche un contact"
                                                DrawDoigt(e.X, e.Y)
                                                AfficheQuoiPre = "Contacts"
                                                MouseChercheUnContact()
                                                Exit Sub
                                            Case "UP"
                                                DrawDoigt(e.X, e.Y)
                                                ' Mouse_Up scrolls the current board back to the
                                                ' top.
                                                Mouse_Up()
                                                Exit Sub
                                        End Select
                                    Else
                                        ' Picks the contact and builds its screen at the base
                                        ' coefficient, then sets UnContact and plays the turn.
                                        ' With CreationImageContatEncours still set, ReDraw then
                                        ' runs the zoom; the flag is cleared only afterwards, so
                                        ' later repaints do not zoom again.
                                        DrawDoigt(e.X, e.Y)
                                        OidSelectionne = InfoPlancheContactAlpha.Oid(I)
                                        ContactSelectionne = OutlookID(OidSelectionne)
                                        CreationImageContatEncours = True
                                        ModDessin.CreationImageContact(ModDessin.CoeffCentreBase)
                                        AfficheQuoiPre = "Contacts"
                                        AfficheQuoi = "UnContact"
                                        AnimDirectX("Contacts", AfficheQuoi)
                                        ReDraw()
                                        CreationImageContatEncours = False
                                    End If
                                End If
                            End If
                        Next
                    End If
                Case "Favoris"
                    If CountMove < SensTouch Then
                        Dim LeX As Integer = -PosXFav + e.X
                        Dim LeY As Integer = -PosYFav + e.Y
                        OidSelectionne = 0
                        ' Same tap test as for Contacts, in Favoris board coordinates; here Nom
                        ' tells which entry is the "Favoris" button.
                        For I = 0 To InfoPlancheContactFavoris.PosX.GetUpperBound(0)
                            If LeX > InfoPlancheContactFavoris.PosX(I) And LeX < InfoPlancheContactFavoris.PosX(I) + InfoPlancheContactFavoris.Width(I) Then
                                If LeY > InfoPlancheContactFavoris.PosY(I) And LeY < InfoPlancheContactFavoris.PosY(I) + InfoPlancheContactFavoris.Height(I) Then
                                    If InfoPlancheContactFavoris.Oid(I) = 0 Then
                                        Select Case InfoPlancheContactFavoris.Nom(I)
                                            Case "Quitter"
                                                DrawDoigt(e.X, e.Y)
                                                MouseQuitter()
                                                Exit Sub
                                            Case "Alphabet"
                                                DrawDoigt(e.X, e.Y)
                                                MouseAlphabet()
                                                AnimDirectX("Favoris", AfficheQuoi)
                                                ReDraw()
                                                Exit Sub
                                            Case "Derniers Appels"
                                                DrawDoigt(e.X, e.Y)
                                                Timer1.Enabled = True
                                                PlancheContactPhotoLastCall()
                                                AfficheQuoi = "Derniers Appels"
                                                AnimDirectX("Favoris", AfficheQuoi)
                                                ReDraw()
                                                Exit Sub
                                            Case "Config"
                                                DrawDoigt(e.X, e.Y)
                                                MouseConfig()
                                                Exit Sub
                                            Case "Cherche un contact"
                                                DrawDoigt(e.X, e.Y)
                                                AfficheQuoiPre = "Favoris"
                                                MouseChercheUnContact()
                                                Exit Sub
                                            Case "UP"
                                                DrawDoigt(e.X, e.Y)
                                                Mouse_Up()
                                                Exit Sub
                                        End Select
                                    Else
                                        DrawDoigt(e.X, e.Y)
                                        OidSelectionne = InfoPlancheContactFavoris.Oid(I)
                                        ContactSelectionne = OutlookID(OidSelectionne)
                                        CreationImageContatEncours = True
                                        ModDessin.CreationImageContact(ModDessin.CoeffCentreBase)
                                        ' The previous board is remembered, so ToucheOK and the
                                        ' other contact buttons return to it.
                                        AfficheQuoiPre = "Favoris"
                                        AfficheQuoi = "UnContact"
                                        AnimDirectX("Favoris", AfficheQuoi)
                                        ReDraw()
                                        CreationImageContatEncours = False
                                    End If
                                End If
                            End If
                        Next
                    End If
                Case "Derniers Appels"
                    If CountMove < SensTouch Then
                        Dim LeX As Integer = -PosXLastCall + e.X
                        Dim LeY As Integer = -PosYLastCall + e.Y
                        OidSelectionne = 0
                        ' Tap test over the last-calls board in its own coordinates.
                        For I = 0 To InfoPlancheLastCall.PosX.GetUpperBound(0)
                            If LeX > InfoPlancheLastCall.PosX(I) And LeX < InfoPlancheLastCall.PosX(I) + InfoPlancheLastCall.Width(I) Then
                                If LeY > InfoPlancheLastCall.PosY(I) And LeY < InfoPlancheLastCall.PosY(I) + InfoPlancheLastCall.Height(I) Then
                                    If InfoPlancheLastCall.Oid(I) = 0 Then
                                        Select Case InfoPlancheLastCall.Nom(I)
                                            Case "Quitter"
                                                DrawDoigt(e.X, e.Y)
                                                MouseQuitter()
                                                Exit Sub
                                            Case "Alphabet"
                                                DrawDoigt(e.X, e.Y)
                                                MouseAlphabet()
                                                AnimDirectX("Derniers Appels", AfficheQuoi)
                                                ReDraw()
                                                Exit Sub
                                            Case "Favoris"
                                                DrawDoigt(e.X, e.Y)
                                                AfficheQuoi = "Favoris"
                                                PlancheContactFavoris(FiltreOutlookFavoris())
                                                AnimDirectX("Derniers Appels", AfficheQuoi)
                                                ReDraw()
                                                Exit Sub
                                            Case "Config"
                                                DrawDoigt(e.X, e.Y)
                                                MouseConfig()
                                                Exit Sub
                                            Case "Cherche un contact"
                                                DrawDoigt(e.X, e.Y)
                                                AfficheQuoiPre = "Derniers Appels"
                                                MouseChercheUnContact()
                                                Exit Sub
                                            Case "UP"
                                                DrawDoigt(e.X, e.Y)
                                                Mouse_Up()
                                                Exit Sub
                                        End Select
                                    Else
                                        DrawDoigt(e.X, e.Y)
                                        ' An entry with a number goes to MakeCall together with
                                        ' the Oid found from its file name. A non-zero Oid opens
                                        ' the info board; 0 dials the number directly.
                                        If InfoPlancheLastCall.Num(I) <> "" Then
                                            MakeCall(InfoPlancheLastCall.Num(I), OutlookOidByFileName(InfoPlancheLastCall.Nom(I)))
                                        Else
                                            MsgBox(Trad("Contact Inconnu") & RetourLigne & Trad("Pas de numéro!"), MsgBoxStyle.Exclamation)
                                        End If
                                        ReDraw()
                                    End If
                                End If
                            End If
                        Next
                    End If
                Case "UnContact"
                    ' The contact screen does not scroll, so screen coordinates are used as they
                    ' are and the bounds include the edges. NumPhone holds either a button key or
                    ' a number to dial.
                    For I = 0 To ClicUnContact.NumPhone.GetUpperBound(0)
                        If e.X >= ClicUnContact.PosX(I) And e.X <= ClicUnContact.PosX(I) + ClicUnContact.Width(I) Then
                            If e.Y >= ClicUnContact.PosY(I) And e.Y <= ClicUnContact.PosY(I) + ClicUnContact.Height(I) Then
                                Select Case ClicUnContact.NumPhone(I)
                                    Case "ToucheOK"
                                        DrawDoigt(e.X, e.Y)
                                        ' AnimDirectX still crops ImCreationImageContact for the
                                        ' outgoing side, so the image is disposed only after the
                                        ' turn and redraw.
                                        AfficheQuoi = AfficheQuoiPre
                                        AnimDirectX("UnContact", AfficheQuoiPre)
                                        ReDraw()
                                        ImCreationImageContact.Dispose()
                                        ImCreationImageContact = Nothing
                                        Exit Sub
                                    Case "ToucheImage"
                                        DrawDoigt(e.X, e.Y)
                                        ' Lets the user pick or shoot a picture. When an existing
                                        ' file is chosen, the contact's picture is changed, the
                                        ' contact is read again and its screen rebuilt, and
                                        ' OnResetImages is set. The screen stays on the contact.
                                        Dim Picture As New Microsoft.WindowsMobile.Forms.SelectPictureDialog
                                        Picture.CameraAccess = True
                                        Picture.ShowDialog()
                                        If Picture.FileName <> "" Then
                                            If IO.File.Exists(Picture.FileName) Then
                                                ChangePictureOutlookID(OidSelectionne, Picture.FileName)
                                                ContactSelectionne = OutlookID(OidSelectionne)
                                                CreationImageContact(1)
                                                OnResetImages = True
                                            End If
                                        End If
                                        Picture.Dispose()
                                        Exit Sub
                                    Case "ToucheOutlook"
                                        DrawDoigt(e.X, e.Y)
                                        VoirOutlookID(OidSelectionne)
                                        ContactSelectionne = OutlookID(OidSelectionne)
                                        CreationImageContact(1)
                                        ReDraw()
                                        Exit Sub
                                    Case "ToucheAdd"
                                        DrawDoigt(e.X, e.Y)
                                        ' Toggles the favourite state. The Favoris board is
                                        ' rebuilt only when returning to it, since the other
                                        ' boards do not list favourites.
                                        If IsFavoris(OidSelectionne) Then
                                            DeleteFavoris(OidSelectionne)
                                        Else
                                            AddFavoris(OidSelectionne)
                                        End If
                                        If AfficheQuoiPre = "Favoris" Then
                                            PlancheContactFavoris(FiltreOutlookFavoris())
                                        End If
                                        AfficheQuoi = AfficheQuoiPre
                                        AnimDirectX("UnContact", AfficheQuoiPre)
                                        ReDraw()
                                        ImCreationImageContact.Dispose()
                                        ImCreationImageContact = Nothing
                                        Exit Sub
                                    Case Else
                                        ' Any other key stored in NumPhone is a phone number: it
                                        ' is dialled, then the screen returns to the previous
                                        ' board.
                                        DrawDoigt(e.X, e.Y)
                                        Call MakeCall(ClicUnContact.NumPhone(I))
                                        AfficheQuoi = AfficheQuoiPre
                                        AnimDirectX("UnContact", AfficheQuoiPre)
                                        ReDraw()
                                        ImCreationImageContact.Dispose()
                                        ImCreationImageContact = Nothing
                                        Exit Sub
                                End Select
                            End If
                        End If
                    Next I
                Case "PlancheAlpha"
                    DrawDoigt(e.X, e.Y)
                    AfficheQuoi = ""
                    For I = 0 To PlancheAlpha.PosX.GetUpperBound(0)
                        If e.X > PlancheAlpha.PosX(I) And e.X < PlancheAlpha.PosX(I) + PlancheAlpha.Width(I) Then
                            If e.Y > PlancheAlpha.PosY(I) And e.Y < PlancheAlpha.PosY(I) + PlancheAlpha.Height(I) Then
                                ' The tapped letter becomes the filter for the Contacts board,
                                ' which is rebuilt before it is shown.
                                AlphaEnCours = PlancheAlpha.Text(I)
                                PlancheContactAlpha(FiltreContactsOutlook(AlphaEnCours))
                                AfficheQuoi = "Contacts"
                                Exit For
                            End If
                        End If
                    Next I
                    If AfficheQuoi = "" Then AfficheQuoi = AfficheQuoiPre
                    AnimDirectX("PlancheAlpha", AfficheQuoi)
                    ReDraw()
                Case "PlancheInfo"
                    ' A tap on a number that does not start with "Oid;" dials it and ends the
                    ' search. An "Oid;" entry opens the Outlook item whose id follows the
                    ' semicolon; "Oid;42" gives 42. Any tap, even one that hits nothing, then goes
                    ' back to Derniers Appels.
                    If CountMove < SensTouch Then
                        DrawDoigt(e.X, e.Y)
                        For I = 0 To PlancheInfo.PosX.GetUpperBound(0)
                            If e.X > PlancheInfo.PosX(I) And e.X < PlancheInfo.PosX(I) + PlancheInfo.Width(I) Then
                                If e.Y > PlancheInfo.PosY(I) And e.Y < PlancheInfo.PosY(I) + PlancheInfo.Height(I) Then
                                    If Mid(PlancheInfo.NumPhone(I), 1, 4) <> "Oid;" Then

                                        MakeTrueCall(PlancheInfo.NumPhone(I))
                                        Exit For

                                    Else
                                        Dim SplitOidSurClicInfo() As String = PlancheInfo.NumPhone(I).Split(";"c)
                                        VoirOutlookID(CLng(SplitOidSurClicInfo(1)))
                                    End If
                                End If
                            End If
                        Next I
                        AfficheQuoi = "Derniers Appels"
                        AnimDirectX("PlancheInfo", AfficheQuoi)
                        ' The info image was cropped by AnimDirectX just before, so it is freed
                        ' only after the turn.
                        ImPlancheInfoByOid.Dispose()
                    End If
                    ReDraw()
            End Select

        End If
    End Sub

    ''' <summary>
    ''' AutoriseClose must be set before Close, or FrmMain_Closing would cancel it.
    ''' </summary>
    Private Sub MouseQuitter()
        AutoriseClose = True
        Me.Close()
        ModTouchCaller.EndProg()
    End Sub

    ''' <summary>
    ''' Stores the current board in AfficheQuoiPre, so a tap outside every letter returns to it.
    ''' </summary>
    Private Sub MouseAlphabet()
        AfficheQuoiPre = AfficheQuoi
        CreationPlancheAlpha()
        AfficheQuoi = "PlancheAlpha"
    End Sub

    ''' <summary>
    ''' Opens the system contact chooser limited to existing contacts, with one required property
    ''' given by its numeric value. A chosen contact goes through the same zoom as a tap on the
    ''' board; the zoom flag is cleared after ReDraw whether or not a contact was chosen.
    ''' </summary>
    Private Sub MouseChercheUnContact()
        Dim MonchooseContact As New Microsoft.WindowsMobile.Forms.ChooseContactDialog
        MonchooseContact.HideNew = True
        MonchooseContact.ChooseContactOnly = True
        Dim PropertiesNeeded() As Microsoft.WindowsMobile.PocketOutlook.ContactProperty = New Microsoft.WindowsMobile.PocketOutlook.ContactProperty() {CType(&H1800001F, Microsoft.WindowsMobile.PocketOutlook.ContactProperty)}
        MonchooseContact.RequiredProperties = PropertiesNeeded
        MonchooseContact.ShowDialog()
        If MonchooseContact.SelectedContact IsNot Nothing Then
            ' The contact's ItemId is turned into a string and then assigned to OidSelectionne.
            OidSelectionne = MonchooseContact.SelectedContact.ItemId.ToString
            ContactSelectionne = OutlookID(OidSelectionne)
            CreationImageContatEncours = True
            ModDessin.CreationImageContact(ModDessin.CoeffCentreBase)
            AfficheQuoi = "UnContact"
        End If
        MonchooseContact.Dispose()
        ReDraw()
        CreationImageContatEncours = False
    End Sub

    ''' <summary>
    ''' Scrolls the current board back to offset 0 by redrawing it at each position on the way. For
    ''' Contacts, the loop variable also jumps by a step worked out from elapsed time, DureeRequise
    ''' and the starting distance. Favoris and Derniers Appels move one pixel per redraw.
    ''' </summary>
    Private Sub Mouse_Up()
        HiResTimer.Start()
        HiResTimer.Reset()

        Dim I As Integer
        Dim TpsRecup As Double
        Select Case AfficheQuoi
            Case "Contacts"
                Dim SaveY As Integer = PosY
                For I = PosY To 0
                    PosY = I
                    ReDraw()
                    TpsRecup = HiResTimer.GetElapsedTime
                    ' Step = |start| × elapsed / DureeRequise. Example: start -600 with elapsed
                    ' equal to a tenth of DureeRequise gives a jump of 60 px, on top of the loop's
                    ' own step of 1.
                    Dim Calc As Integer = Math.Abs(SaveY) / (ModTouchCaller.DureeRequise / TpsRecup)
                    I += Calc
                    If I > 0 Then I = 0
                Next
                ' Forces the final offset to exactly 0, whatever the last loop step left.
                PosY = 0
            Case "Favoris"
                Dim SaveY As Integer = PosYFav
                For I = PosYFav To 0
                    PosYFav = I
                    ReDraw()
                    TpsRecup = HiResTimer.GetElapsedTime
                Next
                PosYFav = 0
            Case "Derniers Appels"
                Dim SaveY As Integer = PosYLastCall
                For I = PosYLastCall To 0
                    PosYLastCall = I
                    ReDraw()
                    TpsRecup = HiResTimer.GetElapsedTime
                Next
                PosYLastCall = 0
        End Select
        ReDraw()
    End Sub

    ''' <summary>
    ''' The settings dialog is modal; after it closes, the board is redrawn and all settings are
    ''' saved.
    ''' </summary>
    Private Sub MouseConfig()
        Dim FrmConfig As New FrmConfig
        FrmConfig.ShowDialog()
        FrmConfig.Dispose()
        ReDraw()
        SauveTouteLaConfig()
    End Sub

    ''' <summary>
    ''' Tap feedback drawn straight onto the screen: two green circles centred on the touch, with
    ''' diameters of 2/3 and 4/5 of TailleMaxDefault. Example: 60 gives a 40 px circle from X-20 and
    ''' a 48 px circle from X-24.
    ''' </summary>
    Private Sub DrawDoigt(ByVal X As Integer, ByVal y As Integer)
        LePen.Width = 3
        LePen.Color = Color.Green

        GFXMain.DrawEllipse(LePen, New Rectangle(X - TailleMaxDefault / 3, y - TailleMaxDefault / 3, TailleMaxDefault / 1.5, TailleMaxDefault / 1.5))
        GFXMain.DrawEllipse(LePen, New Rectangle(X - TailleMaxDefault / 2.5, y - TailleMaxDefault / 2.5, TailleMaxDefault / 1.25, TailleMaxDefault / 1.25))
    End Sub

    ''' <summary>
    ''' A non-zero Oid opens the info board for that contact, scrolled to the top, with a turn from
    ''' Derniers Appels; 0 dials PhoneNumber directly.
    ''' </summary>
    Sub MakeCall(ByVal PhoneNumber As String, Optional ByVal Oid As Long = 0)
        If Oid <> 0 Then
            PlancheInfoByOid(Oid)
            AfficheQuoi = "PlancheInfo"
            AnimDirectX("Derniers Appels", AfficheQuoi)
            PosXInfo = 0
            PosYInfo = 0
            ReDraw()
        Else
            MakeTrueCall(PhoneNumber)
        End If
    End Sub


#Region "DirectX Initializations"
    ''' <summary>
    ''' Creates a windowed, multithreaded device on this form. Any exception returns False, and
    ''' SuiteChargement stores that result in DirectXOk. Creation does not fire DeviceReset, so both
    ''' setup handlers are called by hand once; later resets reach OnResetDevice through the
    ''' handler.
    ''' </summary>
    Public Function InitializeGraphics() As Boolean
        Try
            ' Paramètres de présentation
            ' --------------------------
            PParameters.Windowed = True
            PParameters.SwapEffect = SwapEffect.Discard
            PParameters.EnableAutoDepthStencil = True
            PParameters.AutoDepthStencilFormat = CType(23, DepthFormat)
            ' Surface de rendu
            ' -------------------------------------
            DeviceForm = New Device(0, DeviceType.Default, _
                    Me, CreateFlags.MultiThreaded, PParameters)
            AddHandler DeviceForm.DeviceReset, AddressOf OnResetDevice
            OnCreateDevice(DeviceForm, Nothing)
            OnResetDevice(DeviceForm, Nothing)
        Catch
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Builds the two 6-vertex buffers, in video memory when the device supports vertex buffers
    ''' there, otherwise in system memory. Old buffers are disposed first, because GenereDirectX
    ''' calls this again for every turn with new image sizes.
    ''' </summary>
    Private Sub OnCreateDevice(ByVal sender As Object, ByVal e As EventArgs)
        Dim currentCaps As Caps
        Dim dev As Device = DirectCast(sender, Device)
        currentCaps = dev.DeviceCaps

        Dim m_vbPool As Pool
        If (currentCaps.SurfaceCaps.SupportsVidVertexBuffer) Then
            m_vbPool = Pool.VideoMemory
        Else
            m_vbPool = Pool.SystemMemory
        End If
        If (Not (VBuffer Is Nothing)) Then
            VBuffer.Dispose()
        End If
        VBuffer = New VertexBuffer(GetType(CustomVertex.PositionNormalTextured), 6, dev, _
            CType(128, Usage), CustomVertex.PositionNormalTextured.Format, m_vbPool)
        OnCreateVertexBuffer(VBuffer, Nothing)


        If (Not (VBuffer2 Is Nothing)) Then
            VBuffer2.Dispose()
        End If
        VBuffer2 = New VertexBuffer(GetType(CustomVertex.PositionNormalTextured), 6, dev, _
            CType(128, Usage), CustomVertex.PositionNormalTextured.Format, m_vbPool)
        OnCreateVertexBuffer2(VBuffer2, Nothing)
    End Sub

    ''' <summary>
    ''' Sets render states and makes the two textures from the current ImDirectXGauche and
    ''' ImDirectXDroite; this is how each turn's images get onto the quads. Loader exceptions are
    ''' ignored.
    ''' </summary>
    Private Sub OnResetDevice(ByVal sender As Object, ByVal e As EventArgs)
        Dim dev As Device = DirectCast(sender, Device)
        ' Paramètres de rendu : désactiver l'éclairage, activer le Z-Buffer
        dev.RenderState.CullMode = Cull.None
        dev.RenderState.Lighting = False
        dev.RenderState.ZBufferEnable = True
        dev.RenderState.TexturePerspective = ModTouchCaller.TexturePerspective

        ' Charger les images nécessaires
        If ImDirectXDroite IsNot Nothing Then
            If TextureImage2 IsNot Nothing Then TextureImage2.Dispose()
            Try
                TextureImage2 = ModTextureLoader2.TextureLoaderFromImage(dev, ImDirectXDroite)
            Catch ex As Exception

            End Try
        End If

        If ImDirectXGauche IsNot Nothing Then
            If TextureImage IsNot Nothing Then TextureImage.Dispose()
            Try
                TextureImage = ModTextureLoader2.TextureLoaderFromImage(dev, ImDirectXGauche)
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' First quad in the plane Z = 0, from X 0 to minus the image width and Y 0 to the image
    ''' height, with texture corners on the image corners. Drawn as a strip of 4 triangles: v1 = v3
    ''' and v2 = v4 make the middle two empty, and (0,1,2) and (3,4,5) cover the rectangle.
    ''' </summary>
    Private Sub OnCreateVertexBuffer(ByVal sender As Object, ByVal e As EventArgs)
        ' Créer le buffer de vertex

        Dim vb As VertexBuffer = DirectCast(sender, VertexBuffer)
        Dim v() As CustomVertex.PositionNormalTextured = CType(vb.Lock(0, LockFlags.None),  _
             CustomVertex.PositionNormalTextured())

        Dim LeWidth As Integer = -ImDirectXGauche.Width
        Dim LeHeight As Integer = ImDirectXGauche.Height
        Dim Leprofondeur As Integer = ImDirectXGauche.Width

        ' Créer chaque triangle
        v(0).X = 0
        v(0).Y = 0
        v(0).Z = 0
        v(0).Nx = 0
        v(0).Ny = 0
        v(0).Nz = 0
        v(0).Tu = 0
        v(0).Tv = 0

        v(1).X = LeWidth
        v(1).Y = 0
        v(1).Z = 0
        v(1).Nx = 0
        v(1).Ny = 0
        v(1).Nz = 0
        v(1).Tu = 1
        v(1).Tv = 0

        v(2).X = 0
        v(2).Y = LeHeight
        v(2).Z = 0
        v(2).Nx = 0
        v(2).Ny = 0
        v(2).Nz = 0
        v(2).Tu = 0
        v(2).Tv = 1

        v(3).X = LeWidth
        v(3).Y = 0
        v(3).Z = 0
        v(3).Nx = 0
        v(3).Ny = 0
        v(3).Nz = 0
        v(3).Tu = 1
        v(3).Tv = 0

        v(4).X = 0
        v(4).Y = LeHeight
        v(4).Z = 0
        v(4).Nx = 0
        v(4).Ny = 0
        v(4).Nz = 0
        v(4).Tu = 0
        v(4).Tv = 1

        v(5).X = LeWidth
        v(5).Y = LeHeight
        v(5).Z = 0
        v(5).Nx = 0
        v(5).Ny = 0
        v(5).Nz = 0
        v(5).Tu = 1
        v(5).Tv = 1

        vb.Unlock()
    End Sub

    ''' <summary>
    ''' Second quad in the plane X = minus ImDirectXGauche's width, which is the far edge of the
    ''' first quad, reaching along Z by ImDirectXDroite's width. The two quads meet at a right angle
    ''' along that edge. As a strip, v2 = v3 and v5 = v0, so triangles (0,1,2) and (3,4,5) fill the
    ''' rectangle and the middle two are empty.
    ''' </summary>
    Private Sub OnCreateVertexBuffer2(ByVal sender As Object, ByVal e As EventArgs)
        ' Créer le buffer de vertex

        Dim vb As VertexBuffer = DirectCast(sender, VertexBuffer)
        Dim v() As CustomVertex.PositionNormalTextured = CType(vb.Lock(0, LockFlags.None),  _
             CustomVertex.PositionNormalTextured())
        Dim LeWidth As Integer = -ImDirectXGauche.Width
        Dim LeHeight As Integer = ImDirectXDroite.Height
        Dim Leprofondeur As Integer = ImDirectXDroite.Width

        ' Créer chaque triangle


        v(0).X = LeWidth
        v(0).Y = 0
        v(0).Z = 0
        v(0).Nx = 0
        v(0).Ny = 0
        v(0).Nz = 0
        v(0).Tu = 0
        v(0).Tv = 0

        v(1).X = LeWidth
        v(1).Y = LeHeight
        v(1).Z = 0
        v(1).Nx = 0
        v(1).Ny = 0
        v(1).Nz = 0
        v(1).Tu = 0
        v(1).Tv = 1

        v(2).X = LeWidth
        v(2).Y = LeHeight
        v(2).Z = Leprofondeur
        v(2).Nx = 0
        v(2).Ny = 0
        v(2).Nz = 0
        v(2).Tu = 1
        v(2).Tv = 1

        v(3).X = LeWidth
        v(3).Y = LeHeight
        v(3).Z = Leprofondeur
        v(3).Nx = 0
        v(3).Ny = 0
        v(3).Nz = 0
        v(3).Tu = 1
        v(3).Tv = 1

        v(4).X = LeWidth
        v(4).Y = 0
        v(4).Z = Leprofondeur
        v(4).Nx = 0
        v(4).Ny = 0
        v(4).Nz = 0
        v(4).Tu = 1
        v(4).Tv = 0

        v(5).X = LeWidth
        v(5).Y = 0
        v(5).Z = 0
        v(5).Nx = 0
        v(5).Ny = 0
        v(5).Nz = 0
        v(5).Tu = 0
        v(5).Tv = 0


        vb.Unlock()

    End Sub

    ''' <summary>
    ''' World turns both quads Angle degrees around Y. The camera's up vector is -Y, so image rows,
    ''' stored with Y growing downward, appear upright. Projection uses a 45° field, the aspect of
    ''' ImDirectXGauche, and depth from 1 to 1000.
    ''' </summary>
    Private Sub SetupMatrices()
        ' Effectuer une rotation autour de l'axe Y du rectangle
        DeviceForm.Transform.World = Matrix.RotationY(Angle * (System.Math.PI / 180.0))

        ' Position logique de la caméra
        DeviceForm.Transform.View = Matrix.LookAtLH( _
            New Vector3(PosXCam, PosYCam, PosZCam), _
            New Vector3(PosXTarget, PosYTarget, PosZTarget), _
            New Vector3(0.0F, -1.0F, 0.0F))

        ' Générer la matrice de projection (le premier paramètre indique 
        ' la zone du plan unitaire affichée sur les écrans)
        DeviceForm.Transform.Projection = Matrix.PerspectiveFovLH( _
            CSng(Math.PI / 4), ImDirectXGauche.Width / ImDirectXGauche.Height, 1.0F, 1000.0F)
    End Sub

    ''' <summary>
    ''' Draws one frame of the turn: clears to the colour of pixel (1,1) of ImFond, then draws both
    ''' textured quads. Below 135° the first quad is drawn first and the second last; from 135° on
    ''' the order is reversed.
    ''' </summary>
    Private Sub Render()
        ' Si on n'a pas d'appareil, sortir
        If Microsoft.VisualBasic.IsNothing(DeviceForm) Then Exit Sub

        ' Effacer le buffer d'affichage
        DeviceForm.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, ImFond.GetPixel(1, 1), 1.0F, 0)
        DeviceForm.BeginScene()
        ' Configurer les matrices de transformation
        SetupMatrices()
        If Angle < 135 Then
            ' Redéfinir le material
            DeviceForm.SetTexture(0, TextureImage)
            DeviceForm.TextureState(0).ColorOperation = TextureOperation.Modulate
            DeviceForm.TextureState(0).ColorArgument1 = TextureArgument.TextureColor
            DeviceForm.TextureState(0).ColorArgument2 = TextureArgument.Diffuse
            DeviceForm.TextureState(0).AlphaOperation = TextureOperation.Disable

            DeviceForm.SetStreamSource(0, VBuffer, 0)
            DeviceForm.DrawPrimitives(PrimitiveType.TriangleStrip, 0, 4)


            DeviceForm.SetTexture(0, TextureImage2)
            DeviceForm.TextureState(0).ColorOperation = TextureOperation.Modulate
            DeviceForm.TextureState(0).ColorArgument1 = TextureArgument.TextureColor
            DeviceForm.TextureState(0).ColorArgument2 = TextureArgument.Diffuse
            DeviceForm.TextureState(0).AlphaOperation = TextureOperation.Disable

            DeviceForm.SetStreamSource(0, VBuffer2, 0)
            DeviceForm.DrawPrimitives(PrimitiveType.TriangleStrip, 0, 4)
        Else
            ' Redéfinir le material
            DeviceForm.SetTexture(0, TextureImage2)
            DeviceForm.TextureState(0).ColorOperation = TextureOperation.Modulate
            DeviceForm.TextureState(0).ColorArgument1 = TextureArgument.TextureColor
            DeviceForm.TextureState(0).ColorArgument2 = TextureArgument.Diffuse
            DeviceForm.TextureState(0).AlphaOperation = TextureOperation.Disable

            DeviceForm.SetStreamSource(0, VBuffer2, 0)
            DeviceForm.DrawPrimitives(PrimitiveType.TriangleStrip, 0, 4)

            DeviceForm.SetTexture(0, TextureImage)
            DeviceForm.TextureState(0).ColorOperation = TextureOperation.Modulate
            DeviceForm.TextureState(0).ColorArgument1 = TextureArgument.TextureColor
            DeviceForm.TextureState(0).ColorArgument2 = TextureArgument.Diffuse
            DeviceForm.TextureState(0).AlphaOperation = TextureOperation.Disable

            DeviceForm.SetStreamSource(0, VBuffer, 0)
            DeviceForm.DrawPrimitives(PrimitiveType.TriangleStrip, 0, 4)
        End If

        ' Fin du rendu
        DeviceForm.EndScene()

        ' Présenter le contenu affiché
        DeviceForm.Present()
    End Sub

    ''' <summary>
    ''' Plays one turn. Camera and target are centred on the image; Angle goes 90→180 in one
    ''' direction or 180→90 in the other, and the camera Z moves 229 units in step with it. Each
    ''' frame adds Calc = 90 × elapsed / DureeRequise whole degrees, so the turn lasts about
    ''' DureeRequise whatever the frame rate.
    ''' </summary>
    Private Sub Anim(ByVal SensGaucheADroite As Boolean)
        If DirectXOk Then
            Try

                ' Initialisation des matrices
                PosXCam = ImDirectXDroite.Width / 2
                PosYCam = ImDirectXDroite.Height / 2
                PosZCam = ImDirectXDroite.Width / 2
                PosXTarget = ImDirectXDroite.Width / 2
                PosYTarget = ImDirectXDroite.Height / 2
                PosZTarget = ImDirectXDroite.Width / 2

                Dim Deroulement As Integer = 0
                If SensGaucheADroite Then
                    PosZCam = 593
                    Angle = 90
                    HiResTimer.Start()
                    HiResTimer.Reset()
                    Do While Angle < 180
                        Render()
                        Dim TpsRecup As Double = HiResTimer.GetElapsedTime
                        Dim Calc As Integer = 90 / (ModTouchCaller.DureeRequise / TpsRecup)
                        Angle = Angle + Calc
                        ' Camera shift for this frame is 229 × Calc / 90. Example: Calc 10 moves
                        ' it about 25.4. A frame too short for one whole degree gives Calc 0,
                        ' which makes this 0, so angle and camera stay where they are.
                        Dim PlusOuMoins As Double = 229 / (90 / Calc)
                        PosZCam = PosZCam - PlusOuMoins
                        Deroulement = Deroulement + 1
                    Loop
                    HiResTimer.StopTimer()
                Else
                    PosZCam = 363
                    Angle = 180
                    HiResTimer.Start()
                    HiResTimer.Reset()
                    Do While Angle > 90
                        Render()
                        Dim TpsRecup As Double = HiResTimer.GetElapsedTime
                        Dim Calc As Integer = 90 / (ModTouchCaller.DureeRequise / TpsRecup)
                        Angle = Angle - Calc
                        Dim PlusOuMoins As Double = 229 / (90 / Calc)
                        PosZCam = PosZCam + PlusOuMoins
                        Deroulement = Deroulement + 1
                    Loop
                    HiResTimer.StopTimer()
                End If
                ' When the whole turn took fewer than three rendered frames,
                ' ModTouchCaller.DirectXOk is cleared and no later moves between boards are
                ' animated. Exceptions during the turn are ignored.
                If Deroulement < 3 Then
                    ModTouchCaller.DirectXOk = False
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Turn from board Entree to board Sortie. Each side is cropped to the part that is visible
    ''' now, starting at the absolute value of its offset (offsets are never positive) and one
    ''' working area in size. GenereDirectX loads both crops, Anim turns them, and then the images
    ''' and vertex buffers are disposed, so the next call builds them again.
    ''' </summary>
    Private Sub AnimDirectX(ByVal Entree As String, ByVal Sortie As String)
        If DirectXOk Then
            Dim ImDroiteCentre As Image = Nothing
            Dim ImGaucheCentre As Image = Nothing
            Dim ImOldCentre As Image = Nothing
            Dim GauchevaversDroite As Boolean = False
            ' Leaving PlancheInfo, UnContact or PlancheAlpha turns one way; leaving any other
            ' board turns the other.
            If Entree = "PlancheInfo" Or Entree = "UnContact" Or Entree = "PlancheAlpha" Then GauchevaversDroite = True
            SensDirectX = GauchevaversDroite
            Select Case Entree
                Case "Contacts"
                    ImOldCentre = (InfoPlancheContactAlpha.Image)
                    ImOldCentre = CoupeImage(ImOldCentre, Math.Abs(PosX), Math.Abs(PosY), Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height).Clone
                Case "Favoris"
                    ImOldCentre = InfoPlancheContactFavoris.Image
                    ImOldCentre = CoupeImage(ImOldCentre, Math.Abs(PosXFav), Math.Abs(PosYFav), Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height).Clone
                Case "PlancheAlpha"
                    ImOldCentre = PlancheAlpha.Image.Clone
                Case "Derniers Appels"
                    ImOldCentre = InfoPlancheLastCall.Image
                    ImOldCentre = CoupeImage(ImOldCentre, Math.Abs(PosXLastCall), Math.Abs(PosYLastCall), Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height).Clone
                Case "UnContact"
                    ImOldCentre = ImCreationImageContact.Clone
                Case "PlancheInfo"
                    ImOldCentre = ImPlancheInfoByOid
                    ImOldCentre = CoupeImage(ImOldCentre, Math.Abs(PosXInfo), Math.Abs(PosYInfo), Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height).Clone
                Case "Splash"
                    ImOldCentre = ImSplash
            End Select
            ' Puis Nouveau
            Select Case Sortie
                Case "Contacts"
                    ImGaucheCentre = InfoPlancheContactAlpha.Image
                    GenereDirectX(CoupeImage(ImGaucheCentre, Math.Abs(PosX), Math.Abs(PosY), Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height), ImOldCentre)
                Case "Favoris"
                    ImGaucheCentre = InfoPlancheContactFavoris.Image
                    GenereDirectX(CoupeImage(ImGaucheCentre, Math.Abs(PosXFav), Math.Abs(PosYFav), Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height), ImOldCentre)
                Case "PlancheAlpha"
                    GenereDirectX(CoupeImage(PlancheAlpha.Image, 0, 0, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height), ImOldCentre)
                Case "Derniers Appels"
                    ImGaucheCentre = InfoPlancheLastCall.Image
                    GenereDirectX(CoupeImage(ImGaucheCentre, Math.Abs(PosXLastCall), Math.Abs(PosYLastCall), Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height), ImOldCentre)
                Case "UnContact"
                    GenereDirectX(CoupeImage(ImCreationImageContact, 0, 0, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height), ImOldCentre)
                Case "PlancheInfo"
                    GenereDirectX(CoupeImage(ImPlancheInfoByOid, 0, 0, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height), ImOldCentre)
            End Select

            Anim(GauchevaversDroite)
            ImOldCentre.Dispose()
            ImDirectXGauche.Dispose()
            ImDirectXDroite.Dispose()
            If VBuffer IsNot Nothing Then
                VBuffer.Dispose()
            End If
            If VBuffer2 IsNot Nothing Then
                VBuffer2.Dispose()
            End If
            IO.File.Exists(LeFicherTempo)
        End If
    End Sub

    ''' <summary>
    ''' SensDirectX True puts the new screen (ImGauche) on the first quad and the old one on the
    ''' second; False swaps them. Then the buffers are rebuilt from the new image sizes and the
    ''' textures are loaded again.
    ''' </summary>
    Private Sub GenereDirectX(ByVal ImGauche As Image, ByVal ImDroite As Image)
        If DirectXOk Then
            If SensDirectX Then
                ImDirectXGauche = ImGauche
                ImDirectXDroite = ImDroite
            Else
                ImDirectXGauche = ImDroite
                ImDirectXDroite = ImGauche
            End If
            If DeviceForm IsNot Nothing Then
                OnCreateDevice(DeviceForm, Nothing)
                OnResetDevice(DeviceForm, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Plays the turn from the splash image to the current board once, the first time a scrolling
    ''' board is drawn after loading; without Direct3D it does nothing and the flag stays False.
    ''' </summary>
    Private Sub AnimSplash()
        If DirectXOk Then
            If AfficheSplash = False Then
                If ImSplash IsNot Nothing Then
                    AnimDirectX("Splash", AfficheQuoi)
                    ImSplash.Dispose()
                End If
                AfficheSplash = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the last-calls board on each tick unless a finger is down, and redraws only when
    ''' NewLastCall is set and that board is the one on screen.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Charge Then
            If PlancheContactPhotoLastCallEnCours = False Then
                PlancheContactPhotoLastCall()

                If NewLastCall And AfficheQuoi = "Derniers Appels" Then
                    ReDraw()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Arrow keys move the board by half of TailleMaxDefault; Up adds to the offset and so moves
    ''' the view toward the top. Example: 60 gives 30 px per key press. Enter does nothing.
    ''' </summary>
    Private Sub FrmMain_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If Charge Then
            If e.KeyCode = Windows.Forms.Keys.Up Then ChangeKeyDown(0, TailleMaxDefault / 2)
            If e.KeyCode = Windows.Forms.Keys.Down Then ChangeKeyDown(0, -TailleMaxDefault / 2)
            If e.KeyCode = Windows.Forms.Keys.Left Then ChangeKeyDown(TailleMaxDefault / 2, 0)
            If e.KeyCode = Windows.Forms.Keys.Right Then ChangeKeyDown(-TailleMaxDefault / 2, 0)
            If e.KeyCode = Windows.Forms.Keys.Enter Then

            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds the step to the offset of the board on screen without checking bounds; ReDraw then
    ''' clamps it. The letter board and the contact screen are not moved.
    ''' </summary>
    Private Sub ChangeKeyDown(ByVal DirectionX As Integer, ByVal DirectionY As Integer)
        Select Case AfficheQuoi
            Case "Contacts"

                PosX = PosX + DirectionX
                PosY = PosY + DirectionY
            Case "Favoris"

                PosXFav = PosXFav + DirectionX
                PosYFav = PosYFav + DirectionY
            Case "Derniers Appels"

                PosXLastCall = PosXLastCall + DirectionX
                PosYLastCall = PosYLastCall + DirectionY
            Case "PlancheInfo"
                PosXInfo = PosXInfo + DirectionX
                PosYInfo = PosYInfo + DirectionY
        End Select
        ReDraw()
    End Sub

End Class
