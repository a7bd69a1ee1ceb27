Imports System.Reflection

''' <summary>
''' The rules that the jobs rest on.
''' </summary>
Public Class ConfigTests
    <Fact>
    Public Sub UneEntreeAbsenteGardeLeDefautSeulTrueEstVraiEtLeFichierRelitTout()
        ' The first read of a name that is absent returns the default given, 7. After the reload
        ' further down, a read with default 0 still yields 7, so the test relies on this first
        ' read having stored its default.
        Assert.Equal(7, LoadConfig(7, "EssaiAbsent"))
        SaveConfig("Vrai", "EssaiBooleen")
        ' A saved string other than "True" reads back as False, even when the default is True. The
        ' pair at the end of the test checks the opposite case.
        Assert.False(CBool(LoadConfig(True, "EssaiBooleen")))
        SaveConfig(2.5, "EssaiReel")
        ' SauveConfig writes the values held in memory to Config.XML, so everything below must
        ' come back from the file and not from memory.
        SauveConfig()
        ' As at the next start: the module reads Config.XML and its schema again.
        GetType(FrmMain).Assembly.GetType("TouchCaller.ModDataConfig").GetField("ConfigChargee", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, False)
        ' A default of 0 now, yet 7 is expected: the default kept by the first read was written
        ' and survived the reload.
        Assert.Equal(7, LoadConfig(0, "EssaiAbsent"))
        ' 2.5 must come back as the Double 2.5 when compared against a Double default. The value's
        ' type therefore has to survive the file's text form.
        Assert.Equal(2.5, LoadConfig(0.0, "EssaiReel"))
        SaveConfig("True", "EssaiBooleen")
        ' Only the exact text "True" reads as true.
        Assert.True(CBool(LoadConfig(False, "EssaiBooleen")))
    End Sub
End Class

''' <summary>
''' Trad and TradLangDispo share the global LangueTrad, so each test sets it itself and leaves it on
''' Français.
''' </summary>
Public Class TradTests
    <Fact>
    Public Sub UnMotInconnuEstAjouteAuFichierEtSesApostrophesReviennent()
        ' In English, Trad looks up the French phrase and returns its translation.
        LangueTrad = "English"
        Assert.Equal("Wallpaper", Trad("Fond d'écran"))
        ' An unknown phrase comes back unchanged. It is also added to English.lang.xml, with the
        ' apostrophe stored as a backquote and turned back into an apostrophe on return.
        Assert.Equal("L'essai inconnu", Trad("L'essai inconnu"))
        Assert.Contains("<Mot>L`essai inconnu</Mot>", File.ReadAllText(Path.Combine(AppPath, "English.lang.xml")))
        ' In French, the source phrase is returned as it is.
        LangueTrad = "Français"
        Assert.Equal("Fond d'écran", Trad("Fond d'écran"))
    End Sub

    <Fact>
    Public Sub LesLanguesSontLeFrancaisPuisChaqueFichier()
        ' French comes first, then one entry per language file; English is the one file expected
        ' here.
        Assert.Equal({"Français", "English"}, TradLangDispo())
    End Sub
End Class

Public Class MotsEtNumerosTests
    <Fact>
    Public Sub SepareMotsMetUnMotParLigneCentreSurLePlusLong()
        ' One word per line, joined by RetourLigne. "Lee" (3 letters) under "Marie" (5) gets one
        ' space on each side, while "Ann" stays unpadded.
        Assert.Equal("Ann" & RetourLigne & "Marie" & RetourLigne & " Lee ", SepareMots("Ann Marie Lee"))
        ' The comma is dropped, and "Julie" (5) under "Martin" (6) gets a single leading space.
        Assert.Equal("Martin" & RetourLigne & " Julie", SepareMots("Martin, Julie"))
        ' Two spaces produce an empty word, which becomes a line holding a single space.
        Assert.Equal("A" & RetourLigne & " " & RetourLigne & "B", SepareMots("A  B"))
    End Sub

    <Fact>
    Public Sub Compare2NumIgnoreLePrefixeSaufPourLesNumerosCourts()
        ' Separators are ignored, and a +33 prefix matches a leading 0, so these two forms of one
        ' number are equal.
        Assert.True(Compare2Num("+33 6 12 34 56 78", "06-12-34-56-78"))
        ' A difference in the last digit makes the numbers differ.
        Assert.False(Compare2Num("06 12 34 56 78", "06 12 34 56 79"))
        ' Short numbers are not matched on their common ending: "1234" and "5634" share "34" yet
        ' differ.
        Assert.False(Compare2Num("1234", "5634"))
        ' A number made only of punctuation does not match an empty one.
        Assert.False(Compare2Num("( )", ""))
    End Sub
End Class

Public Class FiltresTests
    ''' <summary>
    ''' Sets the global TriParNom, then returns the Oids of the filtered group in list order.
    ''' </summary>
    Private Function Groupe(ByVal Base As String, ByVal ParNom As Boolean) As Long()
        TriParNom = ParNom
        Return ListeContactOutlook(FiltreContactsOutlook(Base)).Select(Function(C) C.Oid).ToArray
    End Function

    <Fact>
    Public Sub LesGroupesDeLettresSuiventLeTriEtLesNomsVides()
        Assert.Equal({1L, 2L, 8L}, Groupe("", False))
        Assert.Equal({11L}, Groupe("YZ", False))
        ' With sorting by name, the same kind of group yields a different set, so the letter is
        ' taken from a different field in each mode.
        Assert.Equal({1L, 2L, 3L, 7L}, Groupe("ABC", True))
        ' Compare with start-up under TriParNom False, where MNO shows 4 and 7.
        Assert.Equal({6L, 7L}, Groupe("MNO", True))
        ' The sort mode is global, so it is reset for the other tests.
        TriParNom = False
    End Sub

    <Fact>
    Public Sub LesFavorisSeBasculentEtSansFavorisLaListeEstVide()
        ContactsFavoris = ""
        ' With no favourites the list is empty, not the whole contact list.
        Assert.Empty(ListeContactOutlook(FiltreOutlookFavoris()))
        AddFavoris(11)
        ' ContactsFavoris is ",11" at this point, yet 1 must not match inside 11.
        Assert.False(IsFavoris(1))
        AddFavoris(1)
        AddFavoris(11)
        ' After adding 1 and adding 11 a second time, the string holds each Oid once, each
        ' preceded by a comma.
        Assert.Equal(",1,11", ContactsFavoris)
        DeleteFavoris(1)
        ' Once 1 is deleted, the favourites filter lists only contact 11.
        Assert.Equal({11L}, ListeContactOutlook(FiltreOutlookFavoris()).Select(Function(C) C.Oid).ToArray)
        ContactsFavoris = ""
    End Sub

    <Fact>
    Public Sub UnJournalVideDonneUnFiltreValide()
        Dim Journal As String = Path.Combine(AppPath, "CallLog.xml")
        ' The journal is read before being overwritten, and the Finally block writes it back
        ' whatever the assertion does.
        Dim Avant As String = File.ReadAllText(Journal)
        ' A root element with no calls must still give a filter that selects no contacts.
        File.WriteAllText(Journal, "<CallLog />")
        Try
            Assert.Empty(ListeContactOutlook(FiltreLastCall()))
        Finally
            File.WriteAllText(Journal, Avant)
        End Try
    End Sub
End Class

Public Class EcransTests
    <Fact>
    Public Sub LaDerniereCaseDesDerniersAppelsVautSansLimite()
        ' The form is created on the STA thread that SurUnFil runs, with its 60 s timeout.
        SurUnFil(Sub()
                     LangueTrad = "Français"
                     LimiteLastCall = 10000
                     Dim D As New FrmConfig
                     D.Show()
                     ' A stored limit of 10000 puts the track bar on its last position, labelled
                     ' as having no limit.
                     Assert.Equal(D.TrackBarLastCall.Maximum, D.TrackBarLastCall.Value)
                     Assert.EndsWith("Pas de limite", D.LabelLimiteLastCall.Text)
                     D.TrackBarLastCall.Value = 4
                     ' Moving the bar writes LimiteLastCall at once, before the form closes.
                     Assert.Equal(4, LimiteLastCall)
                     D.TrackBarLastCall.Value = D.TrackBarLastCall.Maximum
                     D.Close()
                     ' Returning to the maximum and closing gives 10000 back, so the last position
                     ' maps to that value.
                     Assert.Equal(10000, LimiteLastCall)
                 End Sub)
    End Sub

    <Fact>
    Public Sub UnTapSurLeBordRateEtUnRelacheApresSensTouchMouvementsNeFaitRien()
        SurUnFil(Sub()
                     Dim F As FrmEssai = Demarre()
                     Dim I As Integer = Array.IndexOf(InfoPlancheContactAlpha.Nom, "Favoris")
                     Dim Favoris As Point = Commande(InfoPlancheContactAlpha, "Favoris")
                     ' A tap on the first column of the Favoris zone must miss, leaving the screen
                     ' on Contacts.
                     F.Tape(New Point(InfoPlancheContactAlpha.PosX(I), Favoris.Y))
                     Assert.Equal("Contacts", AfficheQuoi)
                     ' Demarre sets SensTouch to 5. Five moves cancel the tap and four still count
                     ' as one. The cancelling case runs first because a successful tap switches
                     ' the board to Favoris.
                     For Each Mouvements As Integer In {SensTouch, SensTouch - 1}
                         F.Appuie(Favoris.X, Favoris.Y)
                         For N As Integer = 1 To Mouvements
                             F.Bouge(Favoris.X, Favoris.Y)
                         Next
                         F.Relache(Favoris.X, Favoris.Y)
                         Assert.Equal(If(Mouvements = SensTouch, "Contacts", "Favoris"), AfficheQuoi)
                     Next
                     F.Dispose()
                 End Sub)
    End Sub

    <Fact>
    Public Sub UnLancerNeContinueQueSiLeSlideEstActif()
        ' Each case gets its own thread and a freshly started form, since Demarre resets the
        ' boards.
        For Each Slide As Boolean In {True, False}
            SurUnFil(Sub()
                         Dim F As FrmEssai = Demarre(Sub()
                                                         SaveConfig(92, "TailleMaxDefault")
                                                         SaveConfig(Slide, "ActiveSlide")
                                                     End Sub)
                         F.Appuie(64, 200)
                         ' After small 10 px swings, the last move jumps 100 px, from 210 to 110.
                         For Each Y As Integer In {210, 200, 210, 200, 210, 110}
                             F.Bouge(64, Y)
                         Next
                         F.Relache(64, 110)
                         ' Dragged 90 px, the tap lands on Favoris; flicked to the bottom, on Arnaud.
                         F.Tape(New Point(64, 120))
                         ' With slide off, the board stopped where the finger left it, so the view
                         ' changed instead of a contact being selected.
                         If Slide Then Assert.Equal(1L, OidSelectionne) Else Assert.Equal("Favoris", AfficheQuoi)
                         F.Dispose()
                     End Sub)
        Next
    End Sub

    <Fact>
    Public Sub LesFlechesFontDefilerLaPlanche()
        SurUnFil(Sub()
                     Dim F As FrmEssai = Demarre(Sub() SaveConfig(92, "TailleMaxDefault"))
                     ' Five Down keys move the board as far as the flick did, so the same tap at
                     ' (64, 120) reaches contact 1.
                     For N As Integer = 1 To 5
                         F.Touche(Keys.Down)
                     Next
                     F.Tape(New Point(64, 120))
                     Assert.Equal(1L, OidSelectionne)
                     F.Dispose()
                 End Sub)
    End Sub

    <Fact>
    Public Sub LesDerniersAppelsSontRelusToutesLesDixSecondesDansLaLimite()
        SurUnFil(Sub()
                     Dim Journal As String = Path.Combine(AppPath, "CallLog.xml")
                     Dim Avant As String = File.ReadAllText(Journal)
                     ' A limit of 2 keeps the board to two contact entries, whatever the journal
                     ' holds.
                     Dim F As FrmEssai = Demarre(Sub() SaveConfig(2, "LimiteLastCall"))
                     F.Tape(Commande(InfoPlancheContactAlpha, "Derniers Appels"))
                     Assert.Equal(2, Oids(InfoPlancheLastCall).Length)
                     ' The new call is inserted right after the opening tag, ahead of the existing
                     ' calls.
                     File.WriteAllText(Journal, Avant.Replace("<CallLog>", "<CallLog><Call><Name>Simon, Thomas</Name><Number>06 77 88 99 00</Number></Call>"))
                     Try
                         ' Waits up to 15 s, longer than the ten-second re-read named by the test,
                         ' for the new number to appear on the board.
                         Attends(Function() InfoPlancheLastCall.Num.Contains("06 77 88 99 00"), 15)
                         Assert.True(NewLastCall)
                         ' After the reload, the count of contact entries still respects the limit
                         ' of 2.
                         Assert.Equal(2, Oids(InfoPlancheLastCall).Length)
                     Finally
                         ' The journal is restored even if the waits fail.
                         File.WriteAllText(Journal, Avant)
                     End Try
                     F.Dispose()
                 End Sub)
    End Sub
End Class
