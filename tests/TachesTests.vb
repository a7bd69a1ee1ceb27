''' <summary>
''' One test for each job of the program, started and driven as a user does.
''' </summary>
Public Class TachesTests
    <Fact>
    Public Sub Demarrage_DemandeLaLangueAuPremierLancementPuisMontreLeGroupeGarde()
        SurUnFil(Sub()
                     Dim Langues() As String = Nothing
                     ' Repond is armed before Demarre because the language dialog opens while the
                     ' form loads, and Demarre blocks until the first board is drawn.
                     Repond(Of FrmLangue)(Sub(D)
                                              Langues = D.ComboBoxLangue.Items.Cast(Of String).ToArray
                                              D.ComboBoxLangue.SelectedItem = "English"
                                              D.ButtonOk.PerformClick()
                                          End Sub)
                     Dim F As FrmEssai = Demarre(Sub()
                                                     ' An unknown language name makes start-up ask, as on
                                                     ' a first launch.
                                                     SaveConfig("Inconnu", "LangueTrad")
                                                     SaveConfig("MNO", "AlphaEnCours")
                                                 End Sub)
                     Assert.Equal({"Français", "English"}, Langues)
                     Assert.Equal("English", LangueTrad)
                     Assert.NotNull(ImSplash)
                     ' The saved group MNO, rather than the default ABC, is the one shown at
                     ' start.
                     Assert.Equal({4L, 7L}, Oids(InfoPlancheContactAlpha))
                     F.Dispose()
                 End Sub)
    End Sub

    <Fact>
    Public Sub Contacts_UnGlisserFaitDefilerEtUPRevientEnHaut()
        SurUnFil(Sub()
                     Dim F As FrmEssai = Demarre(Sub()
                                                     SaveConfig(92, "TailleMaxDefault")
                                                     ' With slide off, the board follows the finger
                                                     ' exactly, so the drag below moves it by a known
                                                     ' amount.
                                                     SaveConfig(False, "ActiveSlide")
                                                 End Sub)
                     Dim Planche As StrucPlancheContacts = InfoPlancheContactAlpha
                     Assert.Equal({1L, 2L, 8L}, Oids(Planche))
                     Assert.Equal("UP", Planche.Nom(Planche.Nom.Length - 1))
                     ' The drag runs from y 300 to 100, 200 px up, which is why later taps
                     ' subtract 200 from the board's stored positions.
                     F.Appuie(64, 300)
                     For Y As Integer = 280 To 100 Step -20
                         F.Bouge(64, Y)
                     Next
                     F.Relache(64, 100)
                     F.Tape(Contact(Planche, 1) - New Size(0, 200))
                     Assert.Equal(1L, OidSelectionne)
                     ' ToucheOK closes the card and returns to the scrolled board.
                     F.Tape(Zone(ClicUnContact, "ToucheOK"))
                     ' UP, reached at its shifted place, brings the board back to the top, so
                     ' Favoris is then tapped at its unshifted position.
                     F.Tape(Commande(Planche, "UP") - New Size(0, 200))
                     F.Tape(Commande(Planche, "Favoris"))
                     Assert.Equal("Favoris", AfficheQuoi)
                     F.Dispose()
                 End Sub)
    End Sub

    <Fact>
    Public Sub Alphabet_UnGroupeTapeSAfficheSurLesContacts()
        SurUnFil(Sub()
                     Dim F As FrmEssai = Demarre()
                     F.Tape(Commande(InfoPlancheContactAlpha, "Alphabet"))
                     Assert.Equal("PlancheAlpha", AfficheQuoi)
                     Dim I As Integer = Array.IndexOf(PlancheAlpha.Text, "MNO")
                     ' Taps 5 px inside the MNO cell of the alphabet board.
                     F.Tape(New Point(PlancheAlpha.PosX(I) + 5, PlancheAlpha.PosY(I) + 5))
                     Assert.Equal("Contacts", AfficheQuoi)
                     Assert.Equal("MNO", AlphaEnCours)
                     ' Picking a group switches back to Contacts and keeps the group, as the
                     ' start-up test also expects.
                     Assert.Equal({4L, 7L}, Oids(InfoPlancheContactAlpha))
                     F.Dispose()
                 End Sub)
    End Sub

    <Fact>
    Public Sub Fiche_UnNumeroEstAppeleSurOuiEtPasSurNon()
        SurUnFil(Sub()
                     Dim F As FrmEssai = Demarre()
                     F.Tape(Contact(InfoPlancheContactAlpha, 2))
                     Assert.Equal("UnContact", AfficheQuoi)
                     Assert.Equal("Bertin, Claire", ContactSelectionne.FileAs)
                     ' The confirmation opens during the tap, so its answer must be armed first.
                     ' NO dials nothing and returns to Contacts.
                     Repond(Of FrmAskPhone)(Sub(D) D.NO.PerformClick())
                     Assert.Equal("", Appels(Sub() F.Tape(Zone(ClicUnContact, "01 45 67 89 10"))))
                     Assert.Equal("Contacts", AfficheQuoi)
                     F.Tape(Contact(InfoPlancheContactAlpha, 2))
                     Repond(Of FrmAskPhone)(Sub(D) D.YES.PerformClick())
                     ' YES dials: the dialler writes "Talk " and the number to the console, which
                     ' Appels captures.
                     Assert.Equal("Talk 06 22 33 44 55", Appels(Sub() F.Tape(Zone(ClicUnContact, "06 22 33 44 55"))).Trim)
                     F.Tape(Contact(InfoPlancheContactAlpha, 2))
                     ' ToucheOK closes the card without a call.
                     F.Tape(Zone(ClicUnContact, "ToucheOK"))
                     Assert.Equal("Contacts", AfficheQuoi)
                     F.Dispose()
                 End Sub)
    End Sub

    <Fact>
    Public Sub Photo_LeContactGardeLImageChoisieEtLaFicheLaMontre()
        SurUnFil(Sub()
                     ' An 8×8 all-red PNG lets the test recognise the picture by colour.
                     Dim Fichier As String = Path.Combine(Path.GetTempPath, "photo_essai.png")
                     Dim Rouge As New Bitmap(8, 8)
                     Graphics.FromImage(Rouge).Clear(Color.Red)
                     Rouge.Save(Fichier, Imaging.ImageFormat.Png)
                     Dim F As FrmEssai = Demarre()
                     F.Tape(Contact(InfoPlancheContactAlpha, 8))
                     ' Repond(Of Form) answers whichever dialog opens next. The handler walks the
                     ' dialog's whole control tree to find the editable ComboBox, types the path
                     ' and presses the accept button.
                     Repond(Of Form)(Sub(D)
                                         Dim Controles As New List(Of Control) From {D}
                                         ' The list grows while it is indexed, so it is walked
                                         ' breadth-first and the loop stops when the index reaches
                                         ' the count.
                                         For I As Integer = 0 To Integer.MaxValue
                                             If I >= Controles.Count Then Exit For
                                             Controles.AddRange(Controles(I).Controls.Cast(Of Control))
                                         Next
                                         Controles.OfType(Of ComboBox).First(Function(C) C.DropDownStyle = ComboBoxStyle.DropDown).Text = Fichier
                                         CType(D.AcceptButton, Button).PerformClick()
                                     End Sub)
                     F.Tape(Zone(ClicUnContact, "ToucheImage"))
                     ' Pixel (4, 4) of the stored picture must be red: R above 200 and G below 60.
                     Dim Garde As Color = CType(OutlookID(8).Picture, Bitmap).GetPixel(4, 4)
                     ' The drawn card shows the same red 5 px inside its first zone.
                     Dim Montre As Color = CType(ImCreationImageContact, Bitmap).GetPixel(ClicUnContact.PosX(0) + 5, ClicUnContact.PosY(0) + 5)
                     Assert.True(Garde.R > 200 And Garde.G < 60)
                     Assert.True(Montre.R > 200 And Montre.G < 60)
                     F.Dispose()
                 End Sub)
    End Sub

    <Fact>
    Public Sub Outlook_LaFicheOuvreLaVueDuTelephone()
        SurUnFil(Sub()
                     Dim Titre As String = ""
                     Dim F As FrmEssai = Demarre()
                     F.Tape(Contact(InfoPlancheContactAlpha, 2))
                     ' The dialog opened by ToucheOutlook is closed once its title, expected to be
                     ' the contact's FileAs, has been recorded.
                     Repond(Of Form)(Sub(D)
                                         Titre = D.Text
                                         D.Close()
                                     End Sub)
                     F.Tape(Zone(ClicUnContact, "ToucheOutlook"))
                     Assert.Equal("Bertin, Claire", Titre)
                     ' Closing that dialog leaves the card open.
                     Assert.Equal("UnContact", AfficheQuoi)
                     F.Dispose()
                 End Sub)
    End Sub

    <Fact>
    Public Sub Favoris_LeBoutonAjouteOuRetireLeContact()
        SurUnFil(Sub()
                     Dim F As FrmEssai = Demarre()
                     F.Tape(Contact(InfoPlancheContactAlpha, 2))
                     ' ToucheAdd toggles: on a contact that is not yet a favourite, it adds ",2".
                     F.Tape(Zone(ClicUnContact, "ToucheAdd"))
                     Assert.Equal(",2", ContactsFavoris)
                     F.Tape(Commande(InfoPlancheContactAlpha, "Favoris"))
                     Assert.Equal("Favoris", AfficheQuoi)
                     Assert.Equal({2L}, Oids(InfoPlancheContactFavoris))
                     F.Tape(Contact(InfoPlancheContactFavoris, 2))
                     ' The same button on the favourites board removes the contact, leaving an
                     ' empty string and an empty board.
                     F.Tape(Zone(ClicUnContact, "ToucheAdd"))
                     Assert.Equal("", ContactsFavoris)
                     Assert.Empty(Oids(InfoPlancheContactFavoris))
                     F.Dispose()
                 End Sub)
    End Sub

    <Fact>
    Public Sub DerniersAppels_UnAppelantConnuOuvreSaFicheUnInconnuEstAppele()
        SurUnFil(Sub()
                     Dim F As FrmEssai = Demarre()
                     F.Tape(Commande(InfoPlancheContactAlpha, "Derniers Appels"))
                     Assert.Equal("Derniers Appels", AfficheQuoi)
                     Dim Planche As StrucPlancheContacts = InfoPlancheLastCall
                     ' The calls follow the "Cherche un contact" command, so Premier is the first
                     ' call slot.
                     Dim Premier As Integer = Array.IndexOf(Planche.Nom, "Cherche un contact") + 1
                     ' Calls whose number matches no contact have an empty name.
                     Assert.Equal({"Martin, Julie", "", "Arnaud, Bernard", "Martin, Julie", "", "Bertin, Claire"}, Planche.Nom.Skip(Premier).Take(6).ToArray)
                     F.Tape(Centre(Planche, Premier))
                     Assert.Equal("PlancheInfo", AfficheQuoi)
                     ' A known caller opens PlancheInfo, whose zones are "Oid;6" and the caller's
                     ' number.
                     Assert.Equal({"Oid;6", "06 55 66 77 88"}, PlancheInfo.NumPhone)
                     Repond(Of FrmAskPhone)(Sub(D) D.YES.PerformClick())
                     Assert.Equal("Talk 06 55 66 77 88", Appels(Sub() F.Tape(Zone(PlancheInfo, "06 55 66 77 88"))).Trim)
                     ' After the call, the view returns to Derniers Appels.
                     Assert.Equal("Derniers Appels", AfficheQuoi)
                     Repond(Of FrmAskPhone)(Sub(D) D.YES.PerformClick())
                     ' Slot Premier+1 has no name: the tap asks for confirmation at once and then
                     ' dials its number.
                     Assert.Equal("Talk 01 23 45 67 89", Appels(Sub() F.Tape(Centre(Planche, Premier + 1))).Trim)
                     Dim Message As Boolean
                     Repond(Of Form)(Sub(D)
                                         Message = True
                                         D.Close()
                                     End Sub)
                     ' Slot Premier+4 also has no name, but here nothing is dialled and a message
                     ' form opens instead, which the handler closes.
                     Assert.Equal("", Appels(Sub() F.Tape(Centre(Planche, Premier + 4))))
                     Assert.True(Message)
                     F.Dispose()
                 End Sub)
    End Sub

    <Fact>
    Public Sub Recherche_LeContactChoisiOuvreSaFiche()
        SurUnFil(Sub()
                     Dim F As FrmEssai = Demarre()
                     ' The handler selects the contact in the dialog's first ListBox and clicks
                     ' its first Button.
                     Repond(Of Microsoft.WindowsMobile.Forms.ChooseContactDialog)(Sub(D)
                                                                                     D.Controls.OfType(Of ListBox).First.SelectedItem = "Caron, Denis"
                                                                                     D.Controls.OfType(Of Button).First.PerformClick()
                                                                                 End Sub)
                     F.Tape(Commande(InfoPlancheContactAlpha, "Cherche un contact"))
                     Assert.Equal("UnContact", AfficheQuoi)
                     Assert.Equal("Caron, Denis", ContactSelectionne.FileAs)
                     ' The card's second number zone holds the found contact's number, prefix
                     ' included.
                     Assert.Equal("+33 6 98 76 54 32", ClicUnContact.NumPhone(1))
                     F.Dispose()
                 End Sub)
    End Sub

    <Fact>
    Public Sub Config_OkGardeTousLesReglagesDansConfigXML()
        SurUnFil(Sub()
                     Dim APropos As Image = Nothing
                     Dim F As FrmEssai = Demarre()
                     Repond(Of FrmConfig)(Sub(D)
                                              ' The About picture is read while the dialog is
                                              ' open, before the form closes.
                                              APropos = D.PictureBox2.Image
                                              D.RadioButtonTheme.Checked = True
                                              D.RadioButtonTriNom.Checked = True
                                              D.TrackBarLastCall.Value = 5
                                              D.TrackBarTailleMaxDefault.Value = 80
                                              D.CheckBoxActiveSlide.Checked = False
                                              D.ComboBoxLangue.SelectedItem = "English"
                                              ' MenuItem1 is the control pressed to confirm, and
                                              ' it is expected to save every setting.
                                              D.MenuItem1.PerformClick()
                                          End Sub)
                     F.Tape(Commande(InfoPlancheContactAlpha, "Config"))
                     ' LitConfig reads the file as text, so every value is compared as a string.
                     Dim Config As Dictionary(Of String, String) = LitConfig()
                     Assert.NotNull(APropos)
                     Assert.True(File.Exists(Config("FileImFond")))
                     Assert.EndsWith("stwater_240_320.png", Config("FileImFond"))
                     ' The theme changes both the stored background file and the colour of ImFond.
                     Assert.Equal(Color.FromArgb(48, 80, 112).ToArgb, ImFond.GetPixel(1, 1).ToArgb)
                     Assert.Equal("True", Config("TriParNom"))
                     Assert.Equal("5", Config("LimiteLastCall"))
                     Assert.Equal("80", Config("TailleMaxDefault"))
                     Assert.Equal("False", Config("ActiveSlide"))
                     Assert.Equal("English", Config("LangueTrad"))
                     F.Dispose()
                 End Sub)
    End Sub

    <Fact>
    Public Sub Traduction_LesLibellesSuiventLaLangue()
        SurUnFil(Sub()
                     Dim Libelles() As String = Nothing
                     ' The language is saved before start-up, so the dialog's labels are
                     ' translated when it is built.
                     Dim F As FrmEssai = Demarre(Sub() SaveConfig("English", "LangueTrad"))
                     Repond(Of FrmConfig)(Sub(D)
                                              Libelles = {D.TabPageAbout.Text, D.RadioButtonTheme.Text, D.LabelFondEcran.Text}
                                              D.Close()
                                          End Sub)
                     F.Tape(Commande(InfoPlancheContactAlpha, "Config"))
                     Assert.Equal({"About", "Theme", "Wallpaper"}, Libelles)
                     F.Dispose()
                 End Sub)
    End Sub

    <Fact>
    Public Sub Animation_LeChangementDEcranJoueLeRetournement()
        SurUnFil(Sub()
                     Dim F As FrmEssai = Demarre()
                     Dim Avant As String = LeFicherTempo
                     ' LeFicherTempo is redirected and its file deleted first, so the file's
                     ' presence after the switch proves that the flip wrote it.
                     LeFicherTempo = Path.Combine(Path.GetTempPath, "face_essai.jpg")
                     File.Delete(LeFicherTempo)
                     F.Tape(Commande(InfoPlancheContactAlpha, "Alphabet"))
                     ' The faces of the flip went to the device as textures of the screen's size.
                     Assert.Equal(Screen.PrimaryScreen.WorkingArea.Size, New Bitmap(LeFicherTempo).Size)
                     Assert.True(DirectXOk)
                     ' The global path is restored for the other tests.
                     LeFicherTempo = Avant
                     F.Dispose()
                 End Sub)
    End Sub

    <Fact>
    Public Sub Quitter_GardeLesReglagesEtFerme()
        SurUnFil(Sub()
                     Dim F As FrmEssai = Demarre()
                     F.Tape(Contact(InfoPlancheContactAlpha, 2))
                     F.Tape(Zone(ClicUnContact, "ToucheAdd"))
                     ' Config.XML is deleted, so the reads below see only what Quitter writes.
                     File.Delete(Path.Combine(AppPath, "Config.XML"))
                     F.Tape(Commande(InfoPlancheContactAlpha, "Quitter"))
                     ' Quitter disposes the form itself, so the test does not call Dispose.
                     Assert.True(F.IsDisposed)
                     Assert.Equal(",2", LitConfig()("ContactsFavoris"))
                     ' The group kept is the one set by Demarre, ABC.
                     Assert.Equal("ABC", LitConfig()("AlphaEnCours"))
                 End Sub)
    End Sub
End Class
