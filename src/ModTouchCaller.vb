' Holds application-wide state: the application folder, display and touch settings, the current
' view and selection, and contact layout structures. It also holds the start-up and shut-down
' routines. PreInitProg reads the language and asks for one with FrmLangue while it is still
' "Inconnu". InitProg loads each setting through LoadConfig, using the field's current value as
' the default. SauveTouteLaConfig writes those fields back and then persists them, and EndProg
' calls it before disposing OutlookSession and exiting. Small helpers lay out names on several
' lines, toggle the wait cursor, confirm and place calls, test the screen size and find a file in
' \windows\.
Imports System.IO
Imports Microsoft.WindowsMobile.Forms
Imports System.Reflection
Imports Microsoft.WindowsMobile.PocketOutlook
Imports TouchCaller.ModOutlook
Imports Microsoft.WindowsMobile.Telephony
Module ModTouchCaller
    Public AppPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
    Public Version As String = "TouchCaller V 1.0.11"
    Public InfoPlancheContactAlpha As StrucPlancheContacts
    Public InfoPlancheContactFavoris As StrucPlancheContacts
    Public InfoPlancheLastCall As StrucPlancheContacts
    Public ContactSelectionne As Contact

    ''' <summary>
    ''' Carriage return plus line feed, used by SepareMots to break a name into lines.
    ''' </summary>
    Public RetourLigne As String = Chr(13) & Chr(10)

    ''' <summary>
    ''' -1 means not yet chosen; InitProg replaces it with a default based on screen size.
    ''' </summary>
    Public TailleMaxDefault As Integer = -1

    Public SensTouch As Integer = 5

    Public TriParNom As Boolean = False

    Public LimiteLastCall As Integer = 15

    Public AlphaEnCours As String = ""

    Public ConditionPrecedenteAlpha As String

    Public OidSelectionne As Long = 0

    Public ContactsFavoris As String = ""
    Public AfficheQuoi As String = "Contacts"

    Public AfficheQuoiPre As String = ""

    Public PasBarre As Integer = 0


    Public DirectXOk As Boolean


    Public TexturePerspective As Boolean = False

    Public DureeRequise As Double = 0.5

    Public TestDate As Date = CDate("09/09/2007")

    Public ActiveSlide As Boolean = True

    ''' <summary>
    ''' Deleted by EndProg if it exists.
    ''' </summary>
    Public LeFicherTempo As String = "\tempo.jpg"

    Public Structure StrucContactLight
        Dim Nom As String
        Dim Image
        Dim Oid As Long
    End Structure
    Public Structure StrucPlancheContacts
        Dim Image As Drawing.Image
        Dim PosX() As Integer
        Dim PosY() As Integer
        Dim Width() As Integer
        Dim Height() As Integer

        Dim Nom() As String
        Dim Num() As String
        Dim Oid() As Long
    End Structure
    Public PlancheInfo As StrucUnContact
    Public Structure StrucUnContact
        Dim PosX() As Integer
        Dim PosY() As Integer
        Dim Width() As Integer
        Dim Height() As Integer
        Dim NumPhone() As String
    End Structure
    Sub PreInitProg()
        LangueTrad = CStr(LoadConfig(LangueTrad, "LangueTrad"))

        If LangueTrad = "Inconnu" Then
            Dim LeForm As FrmLangue = New FrmLangue
            LeForm.ShowDialog()
            LeForm.Dispose()
        End If
    End Sub
    Sub InitProg()


        ' Strips a leading "file:\" from the assembly location. ChargerConfig builds its paths
        ' from AppPath only once, so a config loaded before this line keeps the earlier path.
        If Mid(AppPath, 1, 6) = "file:\" Then AppPath = Mid(AppPath, 7)

        ContactsFavoris = CStr(LoadConfig(ContactsFavoris, "ContactsFavoris"))

        SensTouch = CInt(LoadConfig(SensTouch, "SensTouch"))

        LimiteLastCall = CInt(LoadConfig(LimiteLastCall, "LimiteLastCall"))

        TriParNom = CBool(LoadConfig(TriParNom, "TriParNom"))

        AlphaEnCours = CStr(LoadConfig(AlphaEnCours, "AlphaEnCours"))
        AfficheQuoi = CStr(LoadConfig(AfficheQuoi, "AfficheQuoi"))

        ' The default is 140 when IsVGA is true and 70 otherwise. The LoadConfig call below then
        ' replaces it with any stored value.
        If TailleMaxDefault = -1 Then
            If IsVGA() Then
                TailleMaxDefault = 140
            Else

                TailleMaxDefault = 70
            End If

        End If

        TailleMaxDefault = CInt(LoadConfig(TailleMaxDefault, "TailleMaxDefault"))


        TexturePerspective = CBool(LoadConfig(TexturePerspective, "TexturePerspective"))

        DureeRequise = CDbl(LoadConfig(DureeRequise, "DureeRequise"))

        ActiveSlide = CBool(LoadConfig(ActiveSlide, "ActiveSlide"))


    End Sub
    Sub EndProg()

        ' Messages are pumped before deleting the file. The settings are saved before the Outlook
        ' session is disposed and the application exits.
        If File.Exists(LeFicherTempo) Then
            DoEvents()
            File.Delete(LeFicherTempo)
        End If

        SauveTouteLaConfig()
        OutlookSession.Dispose()
        Application.Exit()

    End Sub
    Sub SauveTouteLaConfig()
        SaveConfig(LangueTrad, "LangueTrad")
        SaveConfig(ContactsFavoris, "ContactsFavoris")

        SaveConfig(SensTouch, "SensTouch")

        SaveConfig(LimiteLastCall, "LimiteLastCall")

        SaveConfig(TriParNom, "TriParNom")


        ' Whenever AfficheQuoi is not "Contacts", the saved AlphaEnCours is empty.
        If AfficheQuoi <> "Contacts" Then
            AlphaEnCours = ""

        End If
        SaveConfig(AlphaEnCours, "AlphaEnCours")
        SaveConfig(AfficheQuoi, "AfficheQuoi")

        SaveConfig(TexturePerspective, "TexturePerspective")

        SaveConfig(TailleMaxDefault, "TailleMaxDefault")

        SaveConfig(DureeRequise, "DureeRequise")

        SaveConfig(ActiveSlide, "ActiveSlide")


        ' The SaveConfig calls above only update the table in memory; this call writes Config.XML.
        SauveConfig()

    End Sub
    ''' <summary>
    ''' Swallows any exception raised by Application.DoEvents, so callers never see one from here.
    ''' </summary>
    Sub DoEvents()
        Try
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Commas are removed and the text is split on spaces. The first word is kept as is, and each
    ''' later word goes on a new line, centred with spaces to the length of the longest word. For
    ''' example, "Abcde, Xy" gives the words "Abcde" and "Xy", the longest length is 5, and the
    ''' result is "Abcde" &amp; RetourLigne &amp; "  Xy ".
    ''' </summary>
    Public Function SepareMots(ByVal FileAs As String) As String
        Dim MaxLen As Integer
        Dim Mot() As String
        Dim UMot As String
        Dim LesMots As String

        LesMots = ""
        MaxLen = 0

        FileAs = FileAs.Replace(",", "")
        Mot = FileAs.Split(" ")

        For Each FileAs In Mot
            UMot = FileAs
            If UMot.Length > MaxLen Then
                MaxLen = UMot.Length
            End If
        Next

        For Each FileAs In Mot
            UMot = FileAs
            If LesMots = "" Then
                LesMots = UMot
            Else
                LesMots = LesMots + RetourLigne + AjouteEspace(UMot, MaxLen)
            End If
        Next
        SepareMots = LesMots

    End Function
    ''' <summary>
    ''' Pads by alternating a leading space and a trailing space, starting with the leading one, so
    ''' an odd gap puts the extra space on the left. For example, "Xy" to length 5 goes through "
    ''' Xy", " Xy " and "  Xy ". UneEspace stays True, so the inner test passes whenever DeuxEspace
    ''' is True. A word already at or over Len is returned unchanged.
    ''' </summary>
    Private Function AjouteEspace(ByVal LeMot As String, ByVal Len As Integer)
        Dim UneEspace As Boolean = True
        If LeMot.Length < Len Then
            Dim DeuxEspace As Boolean = True
            Do While LeMot.Length <> Len
                If DeuxEspace Then
                    If DeuxEspace = UneEspace Then
                        LeMot = " " & LeMot
                    End If
                Else
                    LeMot = LeMot & " "
                End If
                DeuxEspace = Not (DeuxEspace)
            Loop
        End If

        AjouteEspace = LeMot
    End Function

    ''' <summary>
    ''' DoEvents is called so the cursor change is displayed right away.
    ''' </summary>
    Public Sub Curseur(ByVal Marche As Boolean)
        If Marche Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
        DoEvents()
    End Sub
    Public NumToCall As String

    ''' <summary>
    ''' Shows FrmAskPhone modally and dials only if NumToCall is non-empty afterwards. The number
    ''' passed to Phone.Talk is PhoneNumber, so NumToCall serves only as the go-ahead.
    ''' </summary>
    Public Sub MakeTrueCall(ByVal PhoneNumber As String)

        Dim Lephone As Phone
        Dim LeForm As FrmAskPhone = New FrmAskPhone()
        LeForm.LabelNumber.Text = PhoneNumber
        LeForm.ShowDialog()
        LeForm.Dispose()
        If NumToCall <> "" Then
            Lephone = New Phone
            Lephone.Talk(PhoneNumber)
        End If
    End Sub
    ''' <summary>
    ''' True when either working-area dimension exceeds 330 pixels; otherwise the function returns
    ''' its default of False.
    ''' </summary>
    Public Function IsVGA() As Boolean
        If Screen.PrimaryScreen.WorkingArea.Width > 330 Then
            IsVGA = True
        End If
        If Screen.PrimaryScreen.WorkingArea.Height > 330 Then
            IsVGA = True
        End If
    End Function
    ''' <summary>
    ''' Searches \windows\ in orientation order. In portrait (height greater than width) it tries
    ''' stwater* and then tdywater*; in landscape it tries the reverse. Default_stwater* comes last.
    ''' It returns the first match of the first pattern that finds anything, or "" when none match.
    ''' </summary>
    Public Function FileEcranToday() As String
        Dim FileW As String
        Dim FileW2 As String
        Dim File_Selected() As String
        Dim File_Default As String = "Default_stwater*.*"
        Dim LeRect As Rectangle

        FileEcranToday = ""
        LeRect = Screen.PrimaryScreen.WorkingArea
        If LeRect.Height > Screen.PrimaryScreen.WorkingArea.Width Then
            FileW = "stwater*.*"
            FileW2 = "tdywater*.*"
        Else
            FileW2 = "stwater*.*"
            FileW = "tdywater*.*"
        End If

        File_Selected = Directory.GetFiles("\windows\", FileW)
        If File_Selected.Length > 0 Then
            FileEcranToday = File_Selected(0)
        End If

        If FileEcranToday = "" Then
            File_Selected = Directory.GetFiles("\windows\", FileW2)
            If File_Selected.Length > 0 Then
                FileEcranToday = File_Selected(0)
            End If
        End If

        If FileEcranToday = "" Then
            File_Selected = Directory.GetFiles("\windows\", File_Default)
            If File_Selected.Length > 0 Then
                FileEcranToday = File_Selected(0)
            End If
        End If
        FileEcranToday = FileEcranToday.Replace("\", Path.DirectorySeparatorChar)

    End Function
End Module
