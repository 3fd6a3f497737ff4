' Stand-in for Microsoft ActiveX Data Objects (ADODB), a COM library that cannot be had here.
' It holds only the members that the program calls and hands the work on to System.Data.SqlClient:
' the OLE DB connection string goes over without its Provider part, and failures throw, so that
' the callers' On Error Resume Next sees them in Err.Number.
Imports System.Data.SqlClient

Namespace Global.ADODB

    Public Enum CursorLocationEnum
        adUseServer = 2
        adUseClient = 3
    End Enum

    Public Class Connection
        Public CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
        Public Mode As Integer
        Public CommandTimeout As Integer = 30
        Public ConnectionTimeout As Integer = 15
        Private Verbindung As SqlConnection

        Public Sub Open(ByVal ConnectionString As String)
            Dim Teile As New List(Of String)
            For Each Teil As String In ConnectionString.Split(";"c)
                If Not Teil.Trim.StartsWith("Provider=", StringComparison.OrdinalIgnoreCase) Then Teile.Add(Teil)
            Next
            Verbindung = New SqlConnection(String.Join(";", Teile) & ";Connect Timeout=" & ConnectionTimeout)
            Verbindung.Open()
        End Sub

        ''' <summary>Runs the command text and returns its first result.</summary>
        Public Function Execute(ByVal CommandText As String) As Recordset
            Using Befehl As New SqlCommand(CommandText, Verbindung)
                Befehl.CommandTimeout = CommandTimeout
                Using Leser As SqlDataReader = Befehl.ExecuteReader()
                    Return New Recordset(Leser)
                End Using
            End Using
        End Function

        Public Sub Close()
            If Verbindung IsNot Nothing Then Verbindung.Close()
        End Sub
    End Class

    ''' <summary>A client-side recordset positioned on the first row of the result; the program reads no further.</summary>
    Public Class Recordset
        Private ReadOnly Zeile As Field()

        Friend Sub New(ByVal Leser As SqlDataReader)
            If Leser.Read() Then
                ReDim Zeile(Leser.FieldCount - 1)
                For i As Integer = 0 To Leser.FieldCount - 1
                    Zeile(i) = New Field With {.Value = Leser.GetValue(i)}
                Next
            End If
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return Zeile Is Nothing
            End Get
        End Property

        Public ReadOnly Property Fields As Field()
            Get
                Return Zeile
            End Get
        End Property
    End Class

    Public Class Field
        Public Value As Object
    End Class
End Namespace
