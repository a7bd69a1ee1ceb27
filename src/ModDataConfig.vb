' Stores settings as name/value text pairs in a single DataSet table. The table is saved to
' Config.XML in AppPath, and its schema is saved to ConfigS.XML. Each routine loads the table on
' first use through ChargerConfig, guarded by ConfigChargee. LoadConfig returns a stored value
' converted to the type of the default it is given, or records that default when nothing is
' stored. SaveConfig, ModifConfig and AjouterConfig change only the in-memory table; nothing
' reaches disk until SauveConfig writes the whole table.
Imports System.IO
Module ModDataConfig
    Private LesData As Data.DataSet
    Private Const FileSTR As String = "Config"
    Private Const ExtConf As String = ".XML"

    Private ConfigChargee As Boolean
    Private Sub ChargerConfig()

        Dim LeFichier As String


        ' The flag is set first because the else branch calls SauveConfig, which tests
        ' ConfigChargee; setting it later would send SauveConfig back into ChargerConfig.
        ConfigChargee = True

        LeFichier = AppPath & "\" & FileSTR & ExtConf


        LesData = New Data.DataSet(FileSTR)
        ' Both the data file and the schema file must exist. If either is missing, a new empty
        ' table is built and both files are rewritten, so any existing Config.XML is replaced by
        ' an empty table.
        If File.Exists(LeFichier) And File.Exists(AppPath & "\" & FileSTR & "S.XML") Then
            LesData.ReadXmlSchema(AppPath & "\" & FileSTR & "S.XML")
            LesData.ReadXml(LeFichier)
        Else
            LesData.Tables.Add(FileSTR)
            With LesData.Tables(FileSTR)
                .Columns.Add("Nom", GetType(System.String))
                .Columns.Add("Value", GetType(System.String))

            End With
            LesData.WriteXmlSchema(AppPath & "\" & FileSTR & "S.XML")
            SauveConfig()
        End If
    End Sub
    Public Sub SauveConfig()
        If Not (ConfigChargee) Then ChargerConfig()

        Dim LeFichier As String

        LeFichier = AppPath & "\" & FileSTR & ExtConf

        LesData.WriteXml(LeFichier)

    End Sub
    Private Sub ModifConfig(ByVal Nom As String, ByVal Value As String)
        Dim Champ As String
        Dim LignesDt() As DataRow
        Dim DataTable As New DataTable
        If Not (ConfigChargee) Then ChargerConfig()
        Champ = "Nom = '" & Nom & "'"
        DataTable = LesData.Tables(FileSTR)
        LignesDt = DataTable.Select(Champ, "")

        ' GetUpperBound(0) is -1 when Select found nothing. When several rows share a name, only
        ' the first is updated.
        If LignesDt.GetUpperBound(0) > -1 Then
            LignesDt(0)("Nom") = Nom
            LignesDt(0)("Value") = Value
        Else
            ' An unknown name gets a new row, so repeated calls with the same name never create
            ' duplicate rows.
            AjouterConfig(Nom, Value)
        End If

    End Sub
    Private Sub AjouterConfig(ByVal Nom As String, ByVal Value As String)
        If Not (ConfigChargee) Then ChargerConfig()
        Dim Lignedt As DataRow
        Lignedt = LesData.Tables(FileSTR).NewRow
        Lignedt("Nom") = Nom
        Lignedt("Value") = Value

        LesData.Tables(FileSTR).Rows.Add(Lignedt)

    End Sub
    Private Function RetrouveConfig(ByVal Nom As String) As String
        Dim Champ As String
        Dim LignesDt() As DataRow
        Dim DataTable As New DataTable
        Dim Value As String = ""
        If Not (ConfigChargee) Then ChargerConfig()
        Champ = "Nom = '" & Nom & "'"
        DataTable = LesData.Tables(FileSTR)
        LignesDt = DataTable.Select(Champ, "")

        ' A missing name and a stored empty string both give "", and callers cannot tell the two
        ' apart.
        If LignesDt.GetUpperBound(0) > -1 Then
            Value = CStr(LignesDt(0)("Value"))
        End If
        RetrouveConfig = Value

    End Function
    ''' <summary>
    ''' The runtime type of Variable picks the branch. When the stored text is empty, the incoming
    ''' value is written as the default and returned unchanged. For example, LoadConfig(5,
    ''' "SensTouch") with no row adds "5" and returns 5, and with a stored "8" it returns CInt("8")
    ''' = 8. The DateTime branch returns the stored text as a String. Other types return Variable
    ''' untouched and never read or write the table.
    ''' </summary>
    Public Function LoadConfig(ByVal Variable As Object, ByVal Nom As String) As Object
        Dim TypeVar As String
        TypeVar = Variable.GetType.ToString
        If TypeVar = "System.String" Then
            If RetrouveConfig(Nom) <> "" Then
                Variable = RetrouveConfig(Nom)
            Else
                ModifConfig(Nom, CStr(Variable))
            End If
        ElseIf TypeVar = "System.DateTime" Then
            If RetrouveConfig(Nom) <> "" Then
                Variable = RetrouveConfig(Nom)
            Else
                ModifConfig(Nom, CStr(Variable))
            End If
        ElseIf TypeVar = "System.Boolean" Then
            If RetrouveConfig(Nom) <> "" Then
                ' Only the exact text "True" gives True; any other stored text gives False.
                Variable = CBool(RetrouveConfig(Nom) = "True")
            Else
                ModifConfig(Nom, Variable.ToString)
            End If
        ElseIf TypeVar = "System.Double" Then
            If RetrouveConfig(Nom) <> "" Then
                Variable = CDbl(RetrouveConfig(Nom))
            Else
                ModifConfig(Nom, Variable.ToString)
            End If
        ElseIf TypeVar = "System.Int16" Then
            If RetrouveConfig(Nom) <> "" Then
                Variable = CInt(RetrouveConfig(Nom))
            Else
                ModifConfig(Nom, Variable.ToString)
            End If
        ElseIf TypeVar = "System.Int32" Then
            If RetrouveConfig(Nom) <> "" Then
                Variable = CInt(RetrouveConfig(Nom))
            Else
                ModifConfig(Nom, Variable.ToString)
            End If
        ElseIf TypeVar = "System.Int64" Then
            If RetrouveConfig(Nom) <> "" Then
                Variable = CInt(RetrouveConfig(Nom))
            Else
                ModifConfig(Nom, Variable.ToString)
            End If
        End If
        LoadConfig = Variable
    End Function
    ''' <summary>
    ''' Stores Variable.ToString in memory only; SauveConfig must follow for the value to be
    ''' persisted.
    ''' </summary>
    Public Sub SaveConfig(ByVal Variable As Object, ByVal Nom As String)
        ModifConfig(Nom, Variable.ToString)
    End Sub
End Module
