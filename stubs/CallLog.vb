' Stand-in for the phone's call log (OpenNETCF.Phone.CallLog): CallLog.xml next to the program,
' newest call first, read again at each New.
Namespace OpenNETCF.Phone

    Public Class CallLogEntry
        Public Name As String
        Public Number As String
    End Class

    Public Class CallLog
        Implements IDisposable

        Private Appels As DataTable

        Public Sub New()
            Dim Donnees As New DataSet("CallLog")
            Appels = Donnees.Tables.Add("Call")
            Appels.Columns.Add("Name", GetType(String)).DefaultValue = ""
            Appels.Columns.Add("Number", GetType(String)).DefaultValue = ""
            Donnees.ReadXml(Path.Combine(Path.GetDirectoryName(GetType(CallLog).Assembly.Location), "CallLog.xml"))
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return Appels.Rows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As CallLogEntry
            Get
                Return New CallLogEntry With {.Name = CStr(Appels.Rows(Index)("Name")), .Number = CStr(Appels.Rows(Index)("Number"))}
            End Get
        End Property

        ''' <summary>
        ''' Dispose does nothing in this stub, whereas the real class closes the handle it opened on
        ''' the phone's call log.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
