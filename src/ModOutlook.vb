' Reads and updates Pocket Outlook contacts through one shared session. Filter builders produce
' Restrict conditions for a letter range, favourites or recent calls, and ListeContactOutlook runs
' a condition and turns each match into a StrucContactLight row. Other routines fetch, show or
' re-picture one contact by its numeric Oid. Favourites live in ContactsFavoris as a comma-led
' list of Oids, saved through SaveConfig after every change. Compare2Num matches two phone numbers
' by their trailing digits.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports Microsoft.WindowsMobile.Forms
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports Microsoft.WindowsMobile.PocketOutlook


Module ModOutlook
    ''' <summary>
    ''' Created once when the module loads; every query and update below runs through this session.
    ''' </summary>
    Public OutlookSession As New OutlookSession

    Public Function ListeContactOutlook(Optional ByVal Condition As String = "", Optional ByVal UniquementTelephone As Boolean = True) As StrucContactLight()
        Dim Res() As StrucContactLight
        ReDim Res(-1)
        Dim ListeContacts As ContactCollection
        ' The phone filter is appended starting with " AND (", so a caller's condition must be one
        ' complete expression, such as the parenthesized strings the Filtre functions return.
        If Condition = "" Then Condition = "[FileAs] <>"""""
        Dim i As Long
        Dim LeContact As Contact
        If UniquementTelephone Then
            Dim Filtrephone As String = " AND ("
            Filtrephone &= " [AssistantTelephoneNumber]<>"""" OR"
            Filtrephone &= " [Business2TelephoneNumber]<>"""" OR"
            Filtrephone &= " [BusinessTelephoneNumber]<>"""" OR"
            Filtrephone &= " [CompanyTelephoneNumber]<>"""" OR"
            Filtrephone &= " [Home2TelephoneNumber]<>"""" OR"
            Filtrephone &= " [HomeTelephoneNumber]<>"""" OR"
            Filtrephone &= " [MobileTelephoneNumber]<>"""" OR"
            Filtrephone &= " [RadioTelephoneNumber]<>"""" OR"
            Filtrephone &= " [CarTelephoneNumber]<>"""" )"
            Condition &= Filtrephone
        End If
        ListeContacts = OutlookSession.Contacts.Items.Restrict(Condition)
        For Each LeContact In ListeContacts
            i += 1
            ' The array grows by one slot per contact, so GetUpperBound(0) below always points at
            ' the slot just added.
            ReDim Preserve Res(i - 1)
            If LeContact.Picture IsNot Nothing Then
                Try
                    Res(Res.GetUpperBound(0)).Image = (LeContact.Picture)
                    ' A contact whose picture loads gets an empty Nom; only contacts shown with
                    ' the ImInconnu image carry their FileAs name.
                    Res(Res.GetUpperBound(0)).Nom = ""
                Catch ex As Exception
                    Res(Res.GetUpperBound(0)).Image = ImInconnu
                    Res(Res.GetUpperBound(0)).Nom = ModTouchCaller.SepareMots(LeContact.FileAs)
                End Try
            Else
                Res(Res.GetUpperBound(0)).Image = ImInconnu
                Res(Res.GetUpperBound(0)).Nom = ModTouchCaller.SepareMots(LeContact.FileAs)
            End If
            ' The ItemId text is parsed as the Long Oid used by the "[Oid] =" filters and the
            ' favourites list.
            Res(Res.GetUpperBound(0)).Oid = CLng(LeContact.ItemId.ToString)
        Next
        Return Res
    End Function

    Public Function OutlookID(ByVal ID As Long) As Contact
        Dim Res As New Contact
        Dim ListeContacts As ContactCollection
        ListeContacts = OutlookSession.Contacts.Items.Restrict("[Oid] = " & ID.ToString)
        ' With no match the caller gets a new, unsaved Contact rather than Nothing.
        If ListeContacts.Count > 0 Then Res = ListeContacts(0)
        Return Res
    End Function

    Public Sub ChangePictureOutlookID(ByVal ID As Long, ByVal LaPicture As String)
        Dim ListeContacts As ContactCollection
        ListeContacts = OutlookSession.Contacts.Items.Restrict("[Oid] = " & ID.ToString)
        If ListeContacts.Count > 0 Then
            Dim UnContact As Contact = ListeContacts(0)
            Dim LeFileNameTempo As String
            Dim LaPictureTempo As Image = Nothing
            ' The picture is re-encoded as JPEG into a fixed Tempo.jpg in AppPath, overwritten on
            ' each call, and that file is what SetPicture receives.
            LeFileNameTempo = IO.Path.Combine(AppPath, "Tempo.jpg")
            Try
                LaPictureTempo = New Bitmap(LaPicture)
            Catch ex As Exception
                MsgBox(Trad("Image trop grosse !!!"), MsgBoxStyle.Critical)
                ' A clone is used so the Dispose below never disposes the shared ImInconnu image.
                LaPictureTempo = CType(ImInconnu.Clone, Image)
            End Try
            LaPictureTempo.Save(LeFileNameTempo, Imaging.ImageFormat.Jpeg)
            LaPictureTempo.Dispose()
            Try
                UnContact.SetPicture(LeFileNameTempo)
            Catch ex As Exception
                MsgBox("image trop grosse")
            End Try
            Try
                ' Update writes the change to the store; a failure here is silently ignored.
                UnContact.Update()
            Catch ex As Exception
            End Try

        End If
    End Sub

    Public Sub VoirOutlookID(ByVal ID As Long)
        Dim Res As New Contact
        Dim ListeContacts As ContactCollection
        ListeContacts = OutlookSession.Contacts.Items.Restrict("[Oid] = " & ID.ToString)
        If ListeContacts.Count > 0 Then
            Res = ListeContacts(0)
            Res.ShowDialog()
        End If
    End Sub

    Public Sub AddFavoris(ByVal Oid As Long)
        ' The existing entry is removed before appending, so there are no duplicates and the Oid
        ' moves to the end. Example: ",12,34" with 12 becomes ",12,34,", then ",34,", then ",34",
        ' then ",34,12". An empty list gives ",12".
        ContactsFavoris = (ContactsFavoris & ",").Replace("," & Oid.ToString & ",", ",").TrimEnd(","c)
        ContactsFavoris &= ("," & Oid.ToString)
        SaveConfig(ContactsFavoris, "ContactsFavoris")
    End Sub

    Public Function IsFavoris(ByVal Oid As Long) As Boolean
        ' The trailing comma lets the last entry match, and requiring commas on both sides keeps
        ' Oid 1 from matching 12.
        If InStr(ContactsFavoris & ",", "," & Oid.ToString & ",", CompareMethod.Text) > 0 Then
            Return True
        End If
        Return False
    End Function

    Public Sub DeleteFavoris(ByVal Oid As Long)
        ' Same removal as AddFavoris; an Oid not in the list leaves the string unchanged.
        ContactsFavoris = (ContactsFavoris & ",").Replace("," & Oid.ToString & ",", ",").TrimEnd(","c)
        SaveConfig(ContactsFavoris, "ContactsFavoris")
    End Sub


    Public Function OutlookOidByFileName(ByVal LeFileName As String) As Long
        Dim Res As New Contact
        Dim ListeContacts As ContactCollection
        ' The first match is used; 0 means no contact has this FileAs.
        ' A double quote inside the name is doubled, so the literal stays whole.
        ListeContacts = OutlookSession.Contacts.Items.Restrict("[FileAs] =""" & LeFileName.Replace("""", """""") & """")
        If ListeContacts.Count > 0 Then
            Res = ListeContacts(0)
            Return CLng(Res.ItemId.ToString)

        End If
        Return 0
    End Function

    Public Function FiltreContactsOutlook(ByVal Base As String) As String
        Dim ColonneLastName As String
        Dim ColonneFirstName As String
        ' Only the first letter of Base counts.
        If Base = "" Then Base = "ABC"
        Dim Res As String = ""
        Dim BaseCourte As String
        Dim BaseMax As String
        BaseCourte = Mid(Base, 1, 1)
        ' The range covers three letters: Base "D" gives >= "d" and < "g".
        BaseMax = Chr(Asc(Mid(Base, 1, 1)) + 3)
        ColonneLastName = "[LastName]"
        ColonneFirstName = "[FirstName]"
        ' When TriParNom is False the columns swap, so the letter range tests first names, with
        ' last name as the fallback.
        Select Case TriParNom
            Case False
                ColonneLastName = "[FirstName]"
                ColonneFirstName = "[LastName]"
            Case True
                ColonneLastName = "[LastName]"
                ColonneFirstName = "[FirstName]"

        End Select
        Res = "(("
        Select Case BaseCourte
            ' "A" drops the lower bound, so names sorting before "a" also fall in the first group.
            ' "Y" drops the upper bound so the last group is open-ended.
            Case "A"
                Res &= ColonneLastName & " < """ & LCase(BaseMax) & """"
            Case "Y"
                Res &= ColonneLastName & " > """ & LCase(BaseCourte) & """"
            Case Else
                Res &= ColonneLastName & " >= """ & LCase(BaseCourte) & """ AND " & ColonneLastName & " < """ & LCase(BaseMax) & """"
        End Select
        ' The second branch catches contacts whose primary column is empty by testing the other
        ' column instead.
        Res &= " ) OR ( "
        Select Case BaseCourte
            Case "A"
                Res &= ColonneLastName & " = """" AND " & ColonneFirstName & " < """ & LCase(BaseMax) & """"
            Case "Y"
                Res &= ColonneLastName & " = """" AND " & ColonneFirstName & " > """ & LCase(BaseCourte) & """"
            Case Else
                Res &= ColonneLastName & " = """" AND " & ColonneFirstName & " >= """ & LCase(BaseCourte) & """ AND " & ColonneFirstName & " < """ & LCase(BaseMax) & """"
        End Select
        Res &= "))"
        Return Res
    End Function

    Public Function FiltreOutlookFavoris() As String
        Dim ArrayTempo As String
        Dim ArrayContactsFavoris() As String
        ' Mid drops the leading comma. An empty list splits into one empty element, which returns
        ' a condition on Oid 0, the same value OutlookOidByFileName gives for no match.
        ArrayTempo = Mid(ContactsFavoris, 2)
        ArrayContactsFavoris = ArrayTempo.Split(","c)
        Dim res As String = ""
        Dim i As String
        If ArrayContactsFavoris(0) = "" Then Return "( [Oid] = 0 )"
        For Each i In ArrayContactsFavoris
            res &= " OR [Oid] = " & i
        Next
        If res.Length > 0 Then
            ' Strips the leading " OR ": ",12,34" yields "([Oid] = 12 OR [Oid] = 34)".
            res = Mid(res, 5)
        End If
        Return "(" & res & ")"
    End Function

    Public Function FiltreLastCall() As String
        Dim Journal As Phone.CallLog = Nothing
        Dim i As Long
        Dim Res As String = ""
        Try
            Journal = New Phone.CallLog
            For i = 0 To Journal.Count - 1
                ' Each call-log name is looked up as a FileAs. Unknown names add "[Oid] = 0". An
                ' exception ends the loop but keeps the terms already built.
                Res &= " OR [Oid] = " & OutlookOidByFileName(Journal(CInt(i)).Name).ToString
            Next
        Catch ex As Exception

        Finally
            If Journal IsNot Nothing Then Journal.Dispose()
        End Try
        ' Mid removes the leading " OR "; an empty log still yields a valid condition.
        If Res.Length > 0 Then
            Res = Mid(Res, 5)
        Else
            Res = "[Oid] = 0"
        End If
        Return "(" & Res & ")"
    End Function

    Public Function Compare2Num(ByVal Num1 As String, ByVal Num2 As String) As Boolean
        Num1 = Num1.Replace(" ", "")
        Num2 = Num2.Replace(" ", "")
        Num1 = Num1.Replace("(", "")
        Num2 = Num2.Replace("(", "")
        Num1 = Num1.Replace(")", "")
        Num2 = Num2.Replace(")", "")
        Num1 = Num1.Replace("-", "")
        Num2 = Num2.Replace("-", "")
        ' "+" becomes "00", so "+33…" and "0033…" normalize alike.
        Num1 = Num1.Replace("+", "00")
        Num2 = Num2.Replace("+", "00")
        Dim Longueure As Integer = Num1.Length
        If Longueure > Num2.Length Then Longueure = Num2.Length
        ' Only the last digits are compared: the shorter length, minus 2 when over 4. "0612345678"
        ' and "+33612345678" (13 digits once normalized) compare their last 8 digits, "12345678",
        ' and match.
        If Longueure > 4 Then
            Longueure = Longueure - 2
        End If
        Num1 = Mid(Num1, 1 + Num1.Length - Longueure)
        Num2 = Mid(Num2, 1 + Num2.Length - Longueure)
        ' The emptiness checks stop two numbers with no digits from counting as equal.
        If Num1 = Num2 And Num1 <> "" And Num2 <> "" Then
            Return True
        Else
            Return False
        End If
    End Function


End Module
