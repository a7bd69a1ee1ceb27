' Stand-in for Microsoft.WindowsMobile.PocketOutlook, the phone's Pocket Outlook contacts.
' The store is Contacts.xml next to the program, held in a DataTable; Restrict evaluates the
' phone's filter strings on it once their double-quoted literals are single-quoted.
Imports System.Text

Namespace Microsoft.WindowsMobile.PocketOutlook

    Public Enum ContactProperty
        ''' <summary>
        ''' There is a single placeholder member here, whereas the real enumeration names the
        ''' contact's properties.
        ''' </summary>
        Inconnue = 0
    End Enum

    Friend Module Magasin
        Private LaTable As DataTable

        Private ReadOnly Property Fichier() As String
            Get
                Return Path.Combine(Path.GetDirectoryName(GetType(Magasin).Assembly.Location), "Contacts.xml")
            End Get
        End Property

        ''' <summary>
        ''' Read once from the file; the columns are typed so that [Oid] = n compares numbers and
        ''' every text column reads "" when empty.
        ''' </summary>
        Public Function Table() As DataTable
            If LaTable Is Nothing Then
                Dim Donnees As New DataSet("Contacts")
                LaTable = Donnees.Tables.Add("Contact")
                LaTable.Columns.Add("Oid", GetType(Long)).DefaultValue = 0L
                For Each Colonne As String In New String() {"FileAs", "FirstName", "LastName", _
                        "AssistantTelephoneNumber", "Business2TelephoneNumber", "BusinessTelephoneNumber", _
                        "CompanyTelephoneNumber", "Home2TelephoneNumber", "HomeTelephoneNumber", _
                        "MobileTelephoneNumber", "RadioTelephoneNumber", "CarTelephoneNumber"}
                    LaTable.Columns.Add(Colonne, GetType(String)).DefaultValue = ""
                Next
                LaTable.Columns.Add("Picture", GetType(Byte()))
                Donnees.ReadXml(Fichier)
                For Each Ligne As DataRow In LaTable.Rows
                    For Each Colonne As DataColumn In LaTable.Columns
                        If IsDBNull(Ligne(Colonne)) And Colonne.DataType Is GetType(String) Then Ligne(Colonne) = ""
                    Next
                Next
            End If
            Return LaTable
        End Function

        Public Sub Sauve()
            Table.DataSet.WriteXml(Fichier)
        End Sub
    End Module

    Public Class OutlookSession
        Implements IDisposable

        Public ReadOnly Property Contacts() As New ContactFolder

        ''' <summary>
        ''' Dispose does nothing here, whereas disposing the real session closes its connection to
        ''' the store.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ContactFolder
        Public ReadOnly Property Items() As ContactCollection
            Get
                Return New ContactCollection(Magasin.Table.Select("", "FileAs"))
            End Get
        End Property
    End Class

    Public Class ContactCollection
        Implements IEnumerable

        Private Lignes() As DataRow

        Friend Sub New(ByVal LesLignes() As DataRow)
            Lignes = LesLignes
        End Sub

        ''' <summary>
        ''' [Col] ="x" becomes [Col] ='x' (an apostrophe inside a literal is doubled, a doubled
        ''' double quote stands for one); the text compares without case, and the contacts come
        ''' in FileAs order.
        ''' </summary>
        Public Function Restrict(ByVal Filtre As String) As ContactCollection
            Dim Res As New StringBuilder
            Dim DansTexte As Boolean
            For I As Integer = 0 To Filtre.Length - 1
                Dim Lettre As Char = Filtre(I)
                If Lettre = """"c And DansTexte And Filtre.Substring(I + 1).StartsWith("""") Then
                    Res.Append(""""c)
                    I += 1
                ElseIf Lettre = """"c Then
                    Res.Append("'"c)
                    DansTexte = Not DansTexte
                ElseIf Lettre = "'"c And DansTexte Then
                    Res.Append("''")
                Else
                    Res.Append(Lettre)
                End If
            Next
            Return New ContactCollection(Magasin.Table.Select(Res.ToString, "FileAs"))
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return Lignes.Length
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Contact
            Get
                Return New Contact(Lignes(Index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim Liste As New List(Of Contact)
            For Each Ligne As DataRow In Lignes
                Liste.Add(New Contact(Ligne))
            Next
            Return Liste.GetEnumerator
        End Function
    End Class

    Public Class ItemId
        Private Oid As Long

        Friend Sub New(ByVal LOid As Long)
            Oid = LOid
        End Sub

        Public Overrides Function ToString() As String
            Return Oid.ToString
        End Function
    End Class

    Public Class Contact
        Private Ligne As DataRow

        ''' <summary>
        ''' An empty contact, outside the store (Oid 0).
        ''' </summary>
        Public Sub New()
            Ligne = Magasin.Table.NewRow
        End Sub

        Friend Sub New(ByVal LaLigne As DataRow)
            Ligne = LaLigne
        End Sub

        Public ReadOnly Property ItemId() As ItemId
            Get
                Return New ItemId(CLng(Ligne("Oid")))
            End Get
        End Property

        Private Function Champ(ByVal Nom As String) As String
            If IsDBNull(Ligne(Nom)) Then Return ""
            Return CStr(Ligne(Nom))
        End Function

        ''' <summary>
        ''' This and the fields below are read-only here, whereas in Pocket Outlook they can also be
        ''' set.
        ''' </summary>
        Public ReadOnly Property FileAs() As String
            Get
                Return Champ("FileAs")
            End Get
        End Property
        Public ReadOnly Property FirstName() As String
            Get
                Return Champ("FirstName")
            End Get
        End Property
        Public ReadOnly Property LastName() As String
            Get
                Return Champ("LastName")
            End Get
        End Property
        Public ReadOnly Property AssistantTelephoneNumber() As String
            Get
                Return Champ("AssistantTelephoneNumber")
            End Get
        End Property
        Public ReadOnly Property Business2TelephoneNumber() As String
            Get
                Return Champ("Business2TelephoneNumber")
            End Get
        End Property
        Public ReadOnly Property BusinessTelephoneNumber() As String
            Get
                Return Champ("BusinessTelephoneNumber")
            End Get
        End Property
        Public ReadOnly Property CompanyTelephoneNumber() As String
            Get
                Return Champ("CompanyTelephoneNumber")
            End Get
        End Property
        Public ReadOnly Property Home2TelephoneNumber() As String
            Get
                Return Champ("Home2TelephoneNumber")
            End Get
        End Property
        Public ReadOnly Property HomeTelephoneNumber() As String
            Get
                Return Champ("HomeTelephoneNumber")
            End Get
        End Property
        Public ReadOnly Property MobileTelephoneNumber() As String
            Get
                Return Champ("MobileTelephoneNumber")
            End Get
        End Property
        Public ReadOnly Property RadioTelephoneNumber() As String
            Get
                Return Champ("RadioTelephoneNumber")
            End Get
        End Property
        Public ReadOnly Property CarTelephoneNumber() As String
            Get
                Return Champ("CarTelephoneNumber")
            End Get
        End Property

        ''' <summary>
        ''' The stored picture, Nothing when there is none.
        ''' </summary>
        Public ReadOnly Property Picture() As Image
            Get
                If IsDBNull(Ligne("Picture")) Then Return Nothing
                Return New Bitmap(New MemoryStream(CType(Ligne("Picture"), Byte())))
            End Get
        End Property

        ''' <summary>
        ''' The store keeps its own copy of the file's bytes.
        ''' </summary>
        Public Sub SetPicture(ByVal Fichier As String)
            Ligne("Picture") = File.ReadAllBytes(Fichier)
        End Sub

        Public Sub Update()
            ' Update writes the whole table to the file. A contact made by the empty New has a row
            ' outside the table, so it is never saved, whereas in Pocket Outlook Update adds a new
            ' contact to the store.
            Magasin.Sauve()
        End Sub

        ''' <summary>
        ''' The phone's contact view: the name and the numbers in a message.
        ''' </summary>
        Public Sub ShowDialog()
            Dim Texte As String = ""
            For Each Colonne As DataColumn In Ligne.Table.Columns
                If Colonne.ColumnName.EndsWith("TelephoneNumber") AndAlso Champ(Colonne.ColumnName) <> "" Then
                    Texte &= Champ(Colonne.ColumnName) & vbCrLf
                End If
            Next
            MessageBox.Show(Texte, FileAs)
        End Sub
    End Class

End Namespace
