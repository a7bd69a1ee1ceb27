Imports System.IO
Imports System.Drawing.Imaging
Imports Microsoft.WindowsMobile.PocketOutlook

''' <summary>
''' Everything that the forms draw by code: the background, the splash, the tiles, the boards of
''' FrmMain and the contact card. Every image is as wide as the phone's screen.
''' </summary>
Module ModDessin
    Public ImFond As Bitmap
    Public FileImFond As String = ""
    Public ImSplash As Image
    Public ImOk As Image
    Public ImInconnu As Image
    ''' <summary>
    ''' The command tiles' images, by the Nom that FrmMain_MouseUp matches.
    ''' </summary>
    Private ImCommandes As New Dictionary(Of String, Image)

    ''' <summary>
    ''' The inside of CreationCarre's frame; DrawImageT leaves this colour out.
    ''' </summary>
    Private CouleurTransparente As Color = Color.Magenta
    Private Police As New Font(FontFamily.GenericSansSerif, 8, FontStyle.Bold)
    Private PoliceAlpha As New Font(FontFamily.GenericSansSerif, 16, FontStyle.Bold)
    Private Const Marge As Integer = 6

    Public PlancheContactPhotoLastCallEnCours As Boolean
    Public NewLastCall As Boolean
    Private LastCallPrecedent As String = ""
    Public OnResetImages As Boolean

    Public Structure StrucPlancheAlpha
        Dim Image As Image
        Dim PosX() As Integer
        Dim PosY() As Integer
        Dim Width() As Integer
        Dim Height() As Integer
        Dim Text() As String
    End Structure
    Public PlancheAlpha As StrucPlancheAlpha

    Public ImPlancheInfoByOid As Image

    ''' <summary>
    ''' The card starts at 1 / CoeffCentreBase of its size and grows to 1.
    ''' </summary>
    Public CoeffCentreBase As Double = 3
    Public CreationImageContatEncours As Boolean
    Public ImCreationImageContact As Image
    ''' <summary>
    ''' The card at full size, and the background of the zoom: made once per card.
    ''' </summary>
    Public ImPictureTempoCreationImageContact As Image
    Public ImPictureTempoCreationImageContact2 As Image
    Public ClicUnContact As StrucUnContact

    Public Class ClsHiResTimer
        Private Chrono As New Stopwatch

        Public Sub Start()
            Chrono.Start()
        End Sub

        ''' <summary>
        ''' Zeroes the time and keeps it running.
        ''' </summary>
        Public Sub Reset()
            Chrono.Reset()
            Chrono.Start()
        End Sub

        ''' <summary>
        ''' Seconds since the last Reset.
        ''' </summary>
        Public Function GetElapsedTime() As Double
            Return Chrono.Elapsed.TotalSeconds
        End Function

        Public Sub StopTimer()
            Chrono.Stop()
        End Sub
    End Class
    Public HiResTimer As New ClsHiResTimer

    Private Function Ecran() As Rectangle
        Return Screen.PrimaryScreen.WorkingArea
    End Function

    ''' <summary>
    ''' The stored picture when its file exists, else a plain background of the screen's size.
    ''' </summary>
    Public Sub LoadImageFondEcran()
        FileImFond = CStr(LoadConfig(FileImFond, "FileImFond"))
        If File.Exists(FileImFond) Then
            ImFond = New Bitmap(FileImFond)
        Else
            ImFond = New Bitmap(Ecran.Width, Ecran.Height)
            Dim G As Graphics = Graphics.FromImage(ImFond)
            G.Clear(Color.FromArgb(32, 48, 80))
            G.Dispose()
        End If
    End Sub

    Private Sub DessineFond(ByVal G As Graphics, ByVal Hauteur As Integer)
        Dim Y As Integer
        For Y = 0 To Hauteur Step Ecran.Height
            G.DrawImage(ImFond, New Rectangle(0, Y, Ecran.Width, Ecran.Height))
        Next
    End Sub

    ''' <summary>
    ''' White text with a dark shadow, centred in the zone.
    ''' </summary>
    Private Sub EcritCentre(ByVal G As Graphics, ByVal Texte As String, ByVal Zone As Rectangle, Optional ByVal LaPolice As Font = Nothing)
        Dim Format As New StringFormat
        If LaPolice Is Nothing Then LaPolice = Police
        Format.Alignment = StringAlignment.Center
        Format.LineAlignment = StringAlignment.Center
        G.DrawString(Texte, LaPolice, Brushes.Black, New RectangleF(Zone.X + 1, Zone.Y + 1, Zone.Width, Zone.Height), Format)
        G.DrawString(Texte, LaPolice, Brushes.White, New RectangleF(Zone.X, Zone.Y, Zone.Width, Zone.Height), Format)
    End Sub

    ''' <summary>
    ''' A plain placeholder tile of TailleMaxDefault pixels, with its label.
    ''' </summary>
    Private Function Tuile(ByVal Texte As String, ByVal Couleur As Color) As Image
        Dim Res As New Bitmap(TailleMaxDefault, TailleMaxDefault)
        Dim G As Graphics = Graphics.FromImage(Res)
        G.Clear(Couleur)
        G.DrawRectangle(New Pen(Color.White, 2), 1, 1, TailleMaxDefault - 3, TailleMaxDefault - 3)
        EcritCentre(G, Texte, New Rectangle(0, 0, TailleMaxDefault, TailleMaxDefault))
        G.Dispose()
        Return Res
    End Function

    Public Sub LoadImageTelephone()
        ImOk = Tuile(Trad("Ok"), Color.SeaGreen)
        ImInconnu = Tuile("", Color.SlateGray)
        For Each Commande As String In New String() {"Quitter", "Alphabet", "Favoris", "Derniers Appels", "Config", "Cherche un contact", "UP"}
            ImCommandes(Commande) = Tuile(Trad(Commande), Color.SteelBlue)
        Next
    End Sub

    Public Sub Splash()
        If ImSplash Is Nothing Then
            ImSplash = New Bitmap(Ecran.Width, Ecran.Height)
            Dim G As Graphics = Graphics.FromImage(ImSplash)
            DessineFond(G, Ecran.Height)
            EcritCentre(G, Version, New Rectangle(0, 0, Ecran.Width, Ecran.Height), PoliceAlpha)
            G.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' A frame of that line width with the text centred; its inside is the transparent colour.
    ''' </summary>
    Public Function CreationCarre(ByVal Width As Integer, ByVal Height As Integer, ByVal Epaisseur As Integer, ByVal Texte As String) As Image
        Dim Res As New Bitmap(Width, Height)
        Dim G As Graphics = Graphics.FromImage(Res)
        G.Clear(CouleurTransparente)
        G.DrawRectangle(New Pen(Color.White, Epaisseur), Epaisseur \ 2, Epaisseur \ 2, Width - Epaisseur, Height - Epaisseur)
        EcritCentre(G, Texte, New Rectangle(0, 0, Width, Height))
        G.Dispose()
        Return Res
    End Function

    ''' <summary>
    ''' Draws the image without its transparent colour, at the opacity Alpha (0 to 1).
    ''' </summary>
    Public Sub DrawImageT(ByVal G As Graphics, ByVal LImage As Image, ByVal X As Integer, ByVal Y As Integer, ByVal Alpha As Single)
        Dim Attributs As New ImageAttributes
        Dim Matrice As New ColorMatrix
        Matrice.Matrix33 = Alpha
        Attributs.SetColorKey(CouleurTransparente, CouleurTransparente)
        Attributs.SetColorMatrix(Matrice)
        G.DrawImage(LImage, New Rectangle(X, Y, LImage.Width, LImage.Height), 0, 0, LImage.Width, LImage.Height, GraphicsUnit.Pixel, Attributs)
    End Sub

    Public Function CoupeImage(ByVal LImage As Image, ByVal X As Integer, ByVal Y As Integer, ByVal Width As Integer, ByVal Height As Integer) As Image
        Dim Res As New Bitmap(Width, Height)
        Dim G As Graphics = Graphics.FromImage(Res)
        G.DrawImage(LImage, New Rectangle(0, 0, Width, Height), New Rectangle(X, Y, Width, Height), GraphicsUnit.Pixel)
        G.Dispose()
        Return Res
    End Function

    ''' <summary>
    ''' A board: the commands first, one tile per contact, then "UP"; tiles of TailleMaxDefault in
    ''' rows across the screen, over the background. A contact's tile carries its Oid and shows its
    ''' picture, with its Nom written over it.
    ''' </summary>
    Private Function CreationPlanche(ByVal Commandes() As String, ByVal Contacts() As StrucContactLight) As StrucPlancheContacts
        Dim Res As StrucPlancheContacts
        Dim Colonnes As Integer = Math.Max(1, (Ecran.Width - Marge) \ (TailleMaxDefault + Marge))
        Dim Ecart As Integer = (Ecran.Width - Colonnes * TailleMaxDefault) \ (Colonnes + 1)
        Dim Nombre As Integer = Commandes.Length + Contacts.Length + 1
        Dim Lignes As Integer = (Nombre + Colonnes - 1) \ Colonnes
        Dim I As Integer
        ReDim Res.PosX(Nombre - 1), Res.PosY(Nombre - 1), Res.Width(Nombre - 1), Res.Height(Nombre - 1)
        ReDim Res.Nom(Nombre - 1), Res.Num(Nombre - 1), Res.Oid(Nombre - 1)
        Res.Image = New Bitmap(Ecran.Width, Math.Max(Ecran.Height, Ecart + Lignes * (TailleMaxDefault + Ecart)))
        Dim G As Graphics = Graphics.FromImage(Res.Image)
        DessineFond(G, Res.Image.Height)
        For I = 0 To Nombre - 1
            Res.PosX(I) = Ecart + (I Mod Colonnes) * (TailleMaxDefault + Ecart)
            Res.PosY(I) = Ecart + (I \ Colonnes) * (TailleMaxDefault + Ecart)
            Res.Width(I) = TailleMaxDefault
            Res.Height(I) = TailleMaxDefault
            Res.Num(I) = ""
            Dim Zone As New Rectangle(Res.PosX(I), Res.PosY(I), TailleMaxDefault, TailleMaxDefault)
            If I < Commandes.Length Or I = Nombre - 1 Then
                If I < Commandes.Length Then Res.Nom(I) = Commandes(I) Else Res.Nom(I) = "UP"
                G.DrawImage(ImCommandes(Res.Nom(I)), Zone)
            Else
                Dim LeContact As StrucContactLight = Contacts(I - Commandes.Length)
                Res.Nom(I) = LeContact.Nom
                Res.Oid(I) = LeContact.Oid
                G.DrawImage(LeContact.Image, Zone)
                EcritCentre(G, LeContact.Nom, Zone)
            End If
        Next
        G.Dispose()
        Return Res
    End Function

    Public Sub PlancheContactAlpha(ByVal Condition As String)
        If Condition = ConditionPrecedenteAlpha And Not OnResetImages And InfoPlancheContactAlpha.Image IsNot Nothing Then Exit Sub
        InfoPlancheContactAlpha = CreationPlanche(New String() {"Quitter", "Alphabet", "Favoris", "Derniers Appels", "Config", "Cherche un contact"}, ListeContactOutlook(Condition))
        ConditionPrecedenteAlpha = Condition
        OnResetImages = False
    End Sub

    Public Sub PlancheContactFavoris(ByVal Condition As String)
        InfoPlancheContactFavoris = CreationPlanche(New String() {"Quitter", "Alphabet", "Derniers Appels", "Config", "Cherche un contact"}, ListeContactOutlook(Condition))
    End Sub

    ''' <summary>
    ''' The call log, newest first, at most LimiteLastCall calls. A call's tile carries the Name as
    ''' logged and the Number; a known caller shows the contact's picture, an unknown one its name,
    ''' or its number when it has no name.
    ''' </summary>
    Public Sub PlancheContactPhotoLastCall()
        PlancheContactPhotoLastCallEnCours = True
        Dim Commandes() As String = {"Quitter", "Alphabet", "Favoris", "Config", "Cherche un contact"}
        Dim Journal As New Phone.CallLog
        Dim Nombre As Integer = Math.Min(Journal.Count, LimiteLastCall)
        Dim Appels(Nombre - 1) As StrucContactLight
        Dim Noms(Nombre - 1) As String, Nums(Nombre - 1) As String
        Dim LeLastCall As String = ""
        Dim I As Integer
        For I = 0 To Nombre - 1
            Noms(I) = Journal(I).Name
            Nums(I) = Journal(I).Number
            LeLastCall &= Noms(I) & ";" & Nums(I) & RetourLigne
            Dim Oid As Long = OutlookOidByFileName(Noms(I))
            If Oid <> 0 Then
                Appels(I) = ListeContactOutlook("[Oid] = " & Oid.ToString, False)(0)
            Else
                Appels(I).Image = ImInconnu
                Appels(I).Nom = SepareMots(Noms(I))
                If Noms(I) = "" Then Appels(I).Nom = Nums(I)
            End If
            Appels(I).Oid = I + 1
        Next
        Journal.Dispose()
        NewLastCall = (LeLastCall <> LastCallPrecedent)
        LastCallPrecedent = LeLastCall
        If InfoPlancheLastCall.Image IsNot Nothing Then InfoPlancheLastCall.Image.Dispose()
        InfoPlancheLastCall = CreationPlanche(Commandes, Appels)
        For I = 0 To Nombre - 1
            InfoPlancheLastCall.Nom(Commandes.Length + I) = Noms(I)
            InfoPlancheLastCall.Num(Commandes.Length + I) = Nums(I)
        Next
        PlancheContactPhotoLastCallEnCours = False
    End Sub

    ''' <summary>
    ''' One screen of the nine letter groups, in three rows of three.
    ''' </summary>
    Public Sub CreationPlancheAlpha()
        Dim Groupes() As String = {"ABC", "DEF", "GHI", "JKL", "MNO", "PQR", "STU", "VWX", "YZ"}
        Dim Largeur As Integer = (Ecran.Width - 4 * Marge) \ 3
        Dim Hauteur As Integer = (Ecran.Height - 4 * Marge) \ 3
        Dim I As Integer
        ReDim PlancheAlpha.PosX(8), PlancheAlpha.PosY(8), PlancheAlpha.Width(8), PlancheAlpha.Height(8), PlancheAlpha.Text(8)
        PlancheAlpha.Image = New Bitmap(Ecran.Width, Ecran.Height)
        Dim G As Graphics = Graphics.FromImage(PlancheAlpha.Image)
        DessineFond(G, Ecran.Height)
        For I = 0 To 8
            PlancheAlpha.PosX(I) = Marge + (I Mod 3) * (Largeur + Marge)
            PlancheAlpha.PosY(I) = Marge + (I \ 3) * (Hauteur + Marge)
            PlancheAlpha.Width(I) = Largeur
            PlancheAlpha.Height(I) = Hauteur
            PlancheAlpha.Text(I) = Groupes(I)
            Dim Zone As New Rectangle(PlancheAlpha.PosX(I), PlancheAlpha.PosY(I), Largeur, Hauteur)
            G.FillRectangle(Brushes.SteelBlue, Zone)
            G.DrawRectangle(New Pen(Color.White, 2), Zone)
            EcritCentre(G, Groupes(I), Zone, PoliceAlpha)
        Next
        G.Dispose()
    End Sub

    ''' <summary>
    ''' The contact's nine numbers that are not empty.
    ''' </summary>
    Private Function NumerosContact(ByVal LeContact As Contact) As String()
        Dim Res As New List(Of String)
        For Each Numero As String In New String() {LeContact.AssistantTelephoneNumber, LeContact.Business2TelephoneNumber, _
                LeContact.BusinessTelephoneNumber, LeContact.CompanyTelephoneNumber, LeContact.Home2TelephoneNumber, _
                LeContact.HomeTelephoneNumber, LeContact.MobileTelephoneNumber, LeContact.RadioTelephoneNumber, LeContact.CarTelephoneNumber}
            If Numero <> "" Then Res.Add(Numero)
        Next
        Return Res.ToArray
    End Function

    ''' <summary>
    ''' Draws a contact's picture (or ImInconnu) with its FileAs at the top, then one row per
    ''' number below, in Zones(1...) with NumPhone the number; Zones(0) is the picture's tile.
    ''' </summary>
    Private Function DessineFiche(ByVal G As Graphics, ByVal LeContact As Contact, ByVal HauteurLibre As Integer, ByVal Extra As Integer) As StrucUnContact
        Dim Res As StrucUnContact
        Dim Numeros() As String = NumerosContact(LeContact)
        Dim Nombre As Integer = Numeros.Length + 1 + Extra
        Dim Hauteur As Integer = 32
        Dim I As Integer
        ReDim Res.PosX(Nombre - 1), Res.PosY(Nombre - 1), Res.Width(Nombre - 1), Res.Height(Nombre - 1), Res.NumPhone(Nombre - 1)
        If Numeros.Length > 0 Then Hauteur = Math.Min(Hauteur, HauteurLibre \ Numeros.Length - Marge)
        Dim LaPhoto As Image = LeContact.Picture
        If LaPhoto Is Nothing Then LaPhoto = ImInconnu
        Res.PosX(0) = Marge
        Res.PosY(0) = Marge
        Res.Width(0) = TailleMaxDefault
        Res.Height(0) = TailleMaxDefault
        G.DrawImage(LaPhoto, New Rectangle(Marge, Marge, TailleMaxDefault, TailleMaxDefault))
        EcritCentre(G, LeContact.FileAs, New Rectangle(2 * Marge + TailleMaxDefault, Marge, Ecran.Width - 3 * Marge - TailleMaxDefault, TailleMaxDefault))
        For I = 1 To Numeros.Length
            Res.PosX(I) = Marge
            Res.PosY(I) = 2 * Marge + TailleMaxDefault + (I - 1) * (Hauteur + Marge)
            Res.Width(I) = Ecran.Width - 2 * Marge
            Res.Height(I) = Hauteur
            Res.NumPhone(I) = Numeros(I - 1)
            Dim Zone As New Rectangle(Res.PosX(I), Res.PosY(I), Res.Width(I), Res.Height(I))
            G.FillRectangle(Brushes.SteelBlue, Zone)
            EcritCentre(G, Numeros(I - 1), Zone)
        Next
        Return Res
    End Function

    ''' <summary>
    ''' The info board of a caller who is a contact: its tile (NumPhone "Oid;&lt;oid&gt;" opens
    ''' it) and one tile per number, in screen coordinates at the board's top.
    ''' </summary>
    Public Sub PlancheInfoByOid(ByVal Oid As Long)
        Dim LeContact As Contact = OutlookID(Oid)
        ImPlancheInfoByOid = New Bitmap(Ecran.Width, Ecran.Height)
        Dim G As Graphics = Graphics.FromImage(ImPlancheInfoByOid)
        DessineFond(G, Ecran.Height)
        PlancheInfo = DessineFiche(G, LeContact, Ecran.Height - 2 * Marge - TailleMaxDefault, 0)
        PlancheInfo.NumPhone(0) = "Oid;" & Oid.ToString
        G.Dispose()
    End Sub

    ''' <summary>
    ''' The card of ContactSelectionne: its picture and numbers, and the buttons Ok, picture,
    ''' Outlook and add (or remove) to the favourites at the bottom. Coeff scales it about the
    ''' screen's centre (1 is full size); ClicUnContact holds the zones at full size.
    ''' </summary>
    Public Sub CreationImageContact(ByVal Coeff As Double)
        Dim Cote As Integer = (Ecran.Width - 5 * Marge) \ 4
        If ImPictureTempoCreationImageContact Is Nothing Then
            Dim Boutons() As String = {"ToucheOK", "ToucheImage", "ToucheOutlook", "ToucheAdd"}
            Dim Libelles() As String = {"", Trad("Image"), Trad("Outlook"), Trad("Ajouter")}
            Dim I As Integer
            If IsFavoris(CLng(ContactSelectionne.ItemId.ToString)) Then Libelles(3) = Trad("Retirer")
            ImPictureTempoCreationImageContact = New Bitmap(Ecran.Width, Ecran.Height)
            Dim G As Graphics = Graphics.FromImage(ImPictureTempoCreationImageContact)
            DessineFond(G, Ecran.Height)
            ClicUnContact = DessineFiche(G, ContactSelectionne, Ecran.Height - 4 * Marge - TailleMaxDefault - Cote, 4)
            For I = 0 To 3
                Dim J As Integer = ClicUnContact.NumPhone.Length - 4 + I
                ClicUnContact.PosX(J) = Marge + I * (Cote + Marge)
                ClicUnContact.PosY(J) = Ecran.Height - Marge - Cote
                ClicUnContact.Width(J) = Cote
                ClicUnContact.Height(J) = Cote
                ClicUnContact.NumPhone(J) = Boutons(I)
                Dim Zone As New Rectangle(ClicUnContact.PosX(J), ClicUnContact.PosY(J), Cote, Cote)
                If I = 0 Then
                    G.DrawImage(ImOk, Zone)
                Else
                    G.FillRectangle(Brushes.SeaGreen, Zone)
                    EcritCentre(G, Libelles(I), Zone)
                End If
            Next
            ' A tap on the picture picks a picture too.
            ClicUnContact.NumPhone(0) = "ToucheImage"
            G.Dispose()
        End If
        If ImPictureTempoCreationImageContact2 Is Nothing Then
            ImPictureTempoCreationImageContact2 = New Bitmap(Ecran.Width, Ecran.Height)
            Dim G As Graphics = Graphics.FromImage(ImPictureTempoCreationImageContact2)
            DessineFond(G, Ecran.Height)
            G.Dispose()
        End If
        If ImCreationImageContact IsNot Nothing Then ImCreationImageContact.Dispose()
        ImCreationImageContact = New Bitmap(Ecran.Width, Ecran.Height)
        Dim GCarte As Graphics = Graphics.FromImage(ImCreationImageContact)
        Dim Largeur As Integer = CInt(Ecran.Width / Coeff)
        Dim Hauteur As Integer = CInt(Ecran.Height / Coeff)
        GCarte.DrawImage(ImPictureTempoCreationImageContact2, 0, 0)
        GCarte.DrawImage(ImPictureTempoCreationImageContact, New Rectangle((Ecran.Width - Largeur) \ 2, (Ecran.Height - Hauteur) \ 2, Largeur, Hauteur))
        GCarte.Dispose()
    End Sub
End Module
