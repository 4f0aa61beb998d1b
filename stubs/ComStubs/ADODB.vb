' Stand-in for the ADO COM library (ADODB): the Connection, Recordset, Fields and Field members
' that the program calls, handed on to System.Data.SqlClient. A Provider= keyword is dropped from
' the connection string, and each Execute reads its whole result into a disconnected table, as
' a static client-side recordset would.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Namespace ADODB

    Public Class Connection
        Private m_Connection As SqlConnection
        Private m_Transaction As SqlTransaction
        Public CommandTimeout As Integer = 30

        Public Sub Open(ByVal ConnectionString As String)
            m_Connection = New SqlConnection(Regex.Replace(ConnectionString, "Provider=[^;]*;?", "", RegexOptions.IgnoreCase))
            m_Connection.Open()
        End Sub

        Public ReadOnly Property State() As Integer
            Get
                Return If(m_Connection IsNot Nothing AndAlso m_Connection.State = ConnectionState.Open, 1, 0)
            End Get
        End Property

        Public Function Execute(ByVal CommandText As String, Optional ByRef RecordsAffected As Object = Nothing) As Recordset
            Dim objRecordset As New Recordset
            Using objCommand As New SqlCommand(CommandText, m_Connection, m_Transaction)
                objCommand.CommandTimeout = CommandTimeout
                Using objReader As SqlDataReader = objCommand.ExecuteReader()
                    If objReader.FieldCount > 0 Then
                        objRecordset.Table.Load(objReader)
                        objRecordset.State = 1
                    End If
                    RecordsAffected = objReader.RecordsAffected
                End Using
            End Using
            Return objRecordset
        End Function

        Public Sub BeginTrans()
            m_Transaction = m_Connection.BeginTransaction()
        End Sub

        Public Sub CommitTrans()
            m_Transaction.Commit()
            m_Transaction = Nothing
        End Sub

        Public Sub RollbackTrans()
            m_Transaction.Rollback()
            m_Transaction = Nothing
        End Sub

        Public Sub Close()
            m_Connection.Close()
            m_Transaction = Nothing
        End Sub
    End Class

    Public Class Recordset
        Friend ReadOnly Table As New DataTable
        Private m_Position As Integer
        Public State As Integer

        Public ReadOnly Property EOF() As Boolean
            Get
                Return m_Position >= Table.Rows.Count
            End Get
        End Property

        Public ReadOnly Property Fields() As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        Friend ReadOnly Property Row() As DataRow
            Get
                Return Table.Rows(m_Position)
            End Get
        End Property

        ''' <summary>
        ''' MoveNext past the end raises no error here; it only moves further beyond the rows,
        ''' whereas ADO raises an error when MoveNext is called with EOF already true.
        ''' </summary>
        Public Sub MoveNext()
            m_Position += 1
        End Sub

        ''' <summary>
        ''' Close only resets State: the table and position stay, so Fields still reads rows
        ''' afterwards, where ADO's Recordset.Close frees the data and later field access raises an
        ''' error.
        ''' </summary>
        Public Sub Close()
            State = 0
        End Sub
    End Class

    Public Class Fields
        Private ReadOnly m_Recordset As Recordset

        Friend Sub New(ByVal objRecordset As Recordset)
            m_Recordset = objRecordset
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return m_Recordset.Table.Columns.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                If TypeOf Index Is String Then
                    Return New Field(m_Recordset, m_Recordset.Table.Columns(CStr(Index)))
                End If
                Return New Field(m_Recordset, m_Recordset.Table.Columns(CInt(Index)))
            End Get
        End Property
    End Class

    Public Class Field
        Private ReadOnly m_Recordset As Recordset
        Private ReadOnly m_Column As DataColumn

        Friend Sub New(ByVal objRecordset As Recordset, ByVal objColumn As DataColumn)
            If objColumn Is Nothing Then Throw New IndexOutOfRangeException("Item cannot be found in the collection.")
            m_Recordset = objRecordset
            m_Column = objColumn
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_Column.ColumnName
            End Get
        End Property

        Public ReadOnly Property Value() As Object
            Get
                Return m_Recordset.Row(m_Column)
            End Get
        End Property
    End Class

End Namespace
