Imports System.Threading

''' <summary>
''' FrmMain as the phone drives it: its own mouse and key events, raised by the finger.
''' </summary>
Public Class FrmEssai
    Inherits FrmMain

    Public Sub Appuie(ByVal X As Integer, ByVal Y As Integer)
        OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, X, Y, 0))
    End Sub

    Public Sub Bouge(ByVal X As Integer, ByVal Y As Integer)
        OnMouseMove(New MouseEventArgs(MouseButtons.Left, 0, X, Y, 0))
    End Sub

    Public Sub Relache(ByVal X As Integer, ByVal Y As Integer)
        OnMouseUp(New MouseEventArgs(MouseButtons.Left, 1, X, Y, 0))
    End Sub

    Public Sub Tape(ByVal Point As Point)
        Appuie(Point.X, Point.Y)
        Relache(Point.X, Point.Y)
    End Sub

    Public Sub Touche(ByVal LaTouche As Keys)
        OnKeyDown(New KeyEventArgs(LaTouche))
    End Sub
End Class

Module Essai
    ''' <summary>
    ''' Runs the test on a thread of its own, the program's one UI thread.
    ''' </summary>
    Public Sub SurUnFil(ByVal Action As Action)
        Dim Erreur As Exception = Nothing
        Dim Fil As New Thread(Sub()
                                  Try
                                      Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException, True)
                                      Action()
                                  Catch ex As Exception
                                      Erreur = ex
                                  End Try
                              End Sub)
        Fil.SetApartmentState(ApartmentState.STA)
        Fil.IsBackground = True
        Fil.Start()
        If Not Fil.Join(60000) Then Throw New TimeoutException("the program hung")
        If Erreur IsNot Nothing Then Throw New Exception(Erreur.ToString)
    End Sub

    Public Sub Attends(ByVal Condition As Func(Of Boolean), Optional ByVal Secondes As Integer = 20)
        Dim Fin As Date = Now.AddSeconds(Secondes)
        While Not Condition() And Now < Fin
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Assert.True(Condition(), "waited in vain")
    End Sub

    ''' <summary>
    ''' Known settings (Reglages may change them), then FrmMain shown as the program starts it,
    ''' until its first board is drawn.
    ''' </summary>
    Public Function Demarre(Optional ByVal Reglages As Action = Nothing) As FrmEssai
        LangueTrad = "Français"
        ContactsFavoris = ""
        FileImFond = ""
        SaveConfig(LangueTrad, "LangueTrad")
        SaveConfig(FileImFond, "FileImFond")
        SaveConfig(ContactsFavoris, "ContactsFavoris")
        SaveConfig("Contacts", "AfficheQuoi")
        SaveConfig("ABC", "AlphaEnCours")
        SaveConfig(70, "TailleMaxDefault")
        SaveConfig(True, "ActiveSlide")
        SaveConfig(False, "TriParNom")
        SaveConfig(15, "LimiteLastCall")
        SaveConfig(5, "SensTouch")
        SaveConfig(0.2, "DureeRequise")
        If Reglages IsNot Nothing Then Reglages()
        InfoPlancheContactAlpha = Nothing
        InfoPlancheContactFavoris = Nothing
        InfoPlancheLastCall = Nothing
        ConditionPrecedenteAlpha = Nothing
        ImSplash = Nothing
        ImOk = Nothing
        Dim F As New FrmEssai
        F.Show()
        Attends(Function() ImOk IsNot Nothing And (InfoPlancheContactAlpha.Image IsNot Nothing Or InfoPlancheContactFavoris.Image IsNot Nothing))
        Return F
    End Function

    ''' <summary>
    ''' The next dialog that opens is answered from a timer, as the finger would.
    ''' </summary>
    Public Sub Repond(Of T As Form)(ByVal Reponse As Action(Of T))
        Dim Minuterie As New System.Windows.Forms.Timer With {.Interval = 100}
        Dim Vu As Integer
        AddHandler Minuterie.Tick, Sub()
                                       For Each Dialogue As Form In Application.OpenForms
                                           If TypeOf Dialogue Is T AndAlso Not TypeOf Dialogue Is FrmMain AndAlso Dialogue.Visible AndAlso Not Dialogue.InvokeRequired Then
                                               ' Once the dialog has settled (its loading pumps events too).
                                               Vu += 1
                                               If Vu < 5 Then Exit Sub
                                               Minuterie.Dispose()
                                               Reponse(CType(Dialogue, T))
                                               Exit Sub
                                           End If
                                       Next
                                   End Sub
        Minuterie.Start()
    End Sub

    Public Function Centre(ByVal Planche As StrucPlancheContacts, ByVal I As Integer) As Point
        Return New Point(Planche.PosX(I) + Planche.Width(I) \ 2, Planche.PosY(I) + Planche.Height(I) \ 2)
    End Function

    Public Function Commande(ByVal Planche As StrucPlancheContacts, ByVal Nom As String) As Point
        Return Centre(Planche, Array.IndexOf(Planche.Nom, Nom))
    End Function

    Public Function Contact(ByVal Planche As StrucPlancheContacts, ByVal Oid As Long) As Point
        Return Centre(Planche, Array.IndexOf(Planche.Oid, Oid))
    End Function

    ''' <summary>
    ''' The zone of a card or an info board whose NumPhone is given.
    ''' </summary>
    Public Function Zone(ByVal Fiche As StrucUnContact, ByVal NumPhone As String) As Point
        Dim I As Integer = Array.IndexOf(Fiche.NumPhone, NumPhone)
        Return New Point(Fiche.PosX(I) + Fiche.Width(I) \ 2, Fiche.PosY(I) + Fiche.Height(I) \ 2)
    End Function

    ''' <summary>
    ''' The contacts of a board, without its commands.
    ''' </summary>
    Public Function Oids(ByVal Planche As StrucPlancheContacts) As Long()
        Return Array.FindAll(Planche.Oid, Function(Oid) Oid <> 0)
    End Function

    ''' <summary>
    ''' What the phone dialled while Action ran.
    ''' </summary>
    Public Function Appels(ByVal Action As Action) As String
        Dim Sortie As New StringWriter
        Dim Avant As TextWriter = Console.Out
        Console.SetOut(Sortie)
        Try
            Action()
        Finally
            Console.SetOut(Avant)
        End Try
        Return Sortie.ToString
    End Function

    ''' <summary>
    ''' Config.XML as it stands next to the program: Nom to Value.
    ''' </summary>
    Public Function LitConfig() As Dictionary(Of String, String)
        Dim Res As New Dictionary(Of String, String)
        Dim Donnees As New Data.DataSet
        Donnees.ReadXml(Path.Combine(AppPath, "Config.XML"))
        For Each Ligne As Data.DataRow In Donnees.Tables(0).Rows
            Res(CStr(Ligne("Nom"))) = If(IsDBNull(Ligne("Value")), "", CStr(Ligne("Value")))
        Next
        Return Res
    End Function
End Module
