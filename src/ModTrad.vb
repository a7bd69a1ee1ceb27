' Translates interface strings from French through a per-language file named after the language
' plus ".lang.xml" in AppPath, which holds Mot/Trad pairs. Trad loads the file for LangueTrad when
' it differs from the one loaded, looks up the word, and on a miss stores the word as its own
' translation and saves the file at once. Apostrophes become backticks before the lookup and are
' restored afterwards, so the quoted Select filter stays intact and stored keys hold backticks.
' TradLangDispo lists French plus one entry per language file found.
Imports System.IO
Module ModTrad
    Public LangueTrad As String = "Inconnu"
    Private LesData As Data.DataSet
    Private Const ExtConf As String = ".lang.xml"
    ''' <summary>
    ''' Starts with a value that differs from LangueTrad, so the first Trad call sees a mismatch and
    ''' loads a file.
    ''' </summary>
    Private FichierLangCharger As String = "aucun1235687"
    Private LangEnCours As String = ""

    Private Sub ChargerLang(ByVal File As String)

        Dim LeFichier As String

        LeFichier = AppPath & "\" & File & ExtConf


        LesData = New Data.DataSet("Translate")
        If IO.File.Exists(LeFichier) Then
            LesData.ReadXml(LeFichier)
        Else
            LesData.Tables.Add("Translate")

            With LesData.Tables("Translate")
                .Columns.Add("Mot", GetType(System.String))
                .Columns.Add("Trad", GetType(System.String))

            End With

            ' A missing language file is created at once with an empty Mot/Trad table.
            SauveLang(File)
        End If
        FichierLangCharger = File
    End Sub
    Public Sub SauveLang(ByVal File As String)

        Dim LeFichier As String

        LeFichier = AppPath & "\" & File & ExtConf

        LesData.WriteXml(LeFichier)
    End Sub
    Private Sub AjouterMotLang(ByVal File As String, ByVal Mot As String, ByVal Trad As String)
        Dim Lignedt As DataRow
        Lignedt = LesData.Tables("Translate").NewRow
        Lignedt("Mot") = Mot
        Lignedt("Trad") = Trad

        LesData.Tables("Translate").Rows.Add(Lignedt)
        SauveLang(File)
    End Sub
    Public Function Trad(ByVal Mot As String) As String
        Dim Champ As String
        Dim LignesDt() As DataRow
        Dim DataTable As New DataTable

        Dim UneString As String = ""


        ' French needs no file; the word is returned unchanged.
        If LangueTrad <> "Français" Then


            UneString = ""
            Mot = ApostropheToGood(Mot)

            If FichierLangCharger <> LangueTrad Then
                ChargerLang(LangueTrad)
                LangEnCours = LangueTrad
            End If

            Champ = "Mot = '" & Mot & "'"
            DataTable = LesData.Tables("Translate")
            LignesDt = DataTable.Select(Champ, "")

            If LignesDt.GetUpperBound(0) > -1 Then
                UneString = CStr(LignesDt(0)("Trad"))
            Else
                ' A missing word is added mapped to itself, and the whole file is rewritten on
                ' every miss.
                AjouterMotLang(LangEnCours, Mot, Mot)
                UneString = Mot
            End If
            UneString = GoodToApostrophe(UneString)
            Trad = UneString

        Else

            Trad = Mot
        End If

    End Function
    ''' <summary>
    ''' Index 0 is always "Français", so the array has one more entry than the number of files
    ''' found. For example, with AppPath "\App", the file "\App\English.lang.xml" loses the path and
    ''' separator through Mid(…, AppPath.Length + 2), giving "English.lang.xml". Its last 9
    ''' characters, the length of ExtConf, are then dropped to give "English".
    ''' </summary>
    Public Function TradLangDispo() As String()
        Dim Lesfichier() As String
        Dim i As Integer
        Dim LesLangues() As String
        Lesfichier = Directory.GetFiles(AppPath, "*" & ExtConf)
        ReDim LesLangues(Lesfichier.GetUpperBound(0) + 1)
        LesLangues(0) = "Français"
        For i = 0 To Lesfichier.GetUpperBound(0)
            LesLangues(i + 1) = Mid(Lesfichier(i), AppPath.Length + 2)
            LesLangues(i + 1) = Mid(LesLangues(i + 1), 1, LesLangues(i + 1).Length - ExtConf.Length)

        Next
        TradLangDispo = LesLangues
    End Function
    ''' <summary>
    ''' Replaces each apostrophe with a backtick one character at a time; an empty string gives "".
    ''' </summary>
    Private Function ApostropheToGood(ByVal laChaine As String) As String
        Dim nouvelleChaine As String
        Dim nouvelleChaineTemp As String
        Dim Lettre As String
        Dim i As Integer

        nouvelleChaineTemp = ""

        For i = 1 To Len(laChaine)

            Lettre = Mid(laChaine, i, 1)
            If Lettre = "'" Then
                nouvelleChaineTemp = nouvelleChaineTemp & "`"
            Else
                nouvelleChaineTemp = nouvelleChaineTemp + Lettre
            End If
        Next i

        nouvelleChaine = nouvelleChaineTemp

        ApostropheToGood = nouvelleChaine
    End Function

    ''' <summary>
    ''' Reverses ApostropheToGood. A backtick in the stored translation also comes back as an
    ''' apostrophe.
    ''' </summary>
    Private Function GoodToApostrophe(ByVal laChaine As String) As String
        Dim nouvelleChaine As String
        Dim nouvelleChaineTemp As String
        Dim Lettre As String
        Dim i As Integer

        nouvelleChaineTemp = ""

        For i = 1 To Len(laChaine)
            Lettre = Mid(laChaine, i, 1)
            If Lettre = "`" Then
                nouvelleChaineTemp = nouvelleChaineTemp & "'"
            Else
                nouvelleChaineTemp = nouvelleChaineTemp + Lettre
            End If
        Next i

        nouvelleChaine = nouvelleChaineTemp

        GoodToApostrophe = nouvelleChaine
    End Function

End Module
