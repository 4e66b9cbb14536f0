' Stand-in for System.Data.OracleClient, which needs an Oracle server and Oracle's native client,
' neither to be had here. It holds only the members FREBill calls and hands every call on to
' PostgreSQL through Npgsql; stubs/oitshare.sql holds the database it talks to.

Namespace System.Data.OracleClient

    Public Enum OracleType
        VarChar
        Cursor
        DateTime
        [Double]
        Number
    End Enum

    Public Class OracleConnection
        Implements IDisposable

        Friend ReadOnly Inner As NpgsqlConnection

        Public Sub New(ByVal connectionString As String)
            Inner = New NpgsqlConnection(connectionString)
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub

    End Class

    Public Class OracleParameter

        Public Property ParameterName As String
        Public Property OracleType As OracleType
        Public Property Direction As ParameterDirection = ParameterDirection.Input
        Public Property Size As Integer
        Public Property Value As Object

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String, ByVal type As OracleType)
            ParameterName = name
            OracleType = type
        End Sub

        Public Sub New(ByVal name As String, ByVal type As OracleType, ByVal size As Integer)
            Me.New(name, type)
            Me.Size = size
        End Sub

        ''' <summary>
        ''' The pages hand in text for dates and numbers, so the value is converted by type here;
        ''' Nothing and DBNull go as a typed null.
        ''' </summary>
        Friend Function ToNpgsql() As NpgsqlParameter
            Dim p As New NpgsqlParameter(ParameterName, DbTypeOf(OracleType))
            If Value Is Nothing OrElse IsDBNull(Value) Then
                p.Value = DBNull.Value
            Else
                Select Case OracleType
                    Case OracleType.DateTime
                        p.Value = CDate(Value)
                    Case OracleType.Double
                        p.Value = CDbl(Value)
                    Case OracleType.Number
                        p.Value = CDec(Value)
                    Case Else
                        p.Value = CStr(Value)
                End Select
            End If
            Return p
        End Function

        Private Shared Function DbTypeOf(ByVal type As OracleType) As NpgsqlDbType
            Select Case type
                Case OracleType.DateTime
                    Return NpgsqlDbType.Timestamp
                Case OracleType.Double
                    Return NpgsqlDbType.Double
                Case OracleType.Number
                    Return NpgsqlDbType.Numeric
                Case Else
                    Return NpgsqlDbType.Varchar
            End Select
        End Function

    End Class

    Public Class OracleParameterCollection

        Friend ReadOnly List As New List(Of OracleParameter)

        Public Function Add(ByVal name As String, ByVal type As OracleType) As OracleParameter
            Return Add(New OracleParameter(name, type))
        End Function

        Public Function Add(ByVal param As OracleParameter) As OracleParameter
            ' Adds without any check, so Nothing goes into the list here, where
            ' System.Data.OracleClient throws ArgumentNullException.
            List.Add(param)
            Return param
        End Function

        Public Sub Clear()
            List.Clear()
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As OracleParameter
            Get
                ' A name that is not in the list gives Nothing in this stub, where
                ' System.Data.OracleClient throws IndexOutOfRangeException.
                Return List.Find(Function(p) String.Equals(p.ParameterName, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A stored procedure OWNER.PACKAGE.PROC runs as SELECT * FROM OWNER.PACKAGE.PROC(p => @p, ...)
    ''' over its input parameters: PostgreSQL reads the name as database.schema.function. A Cursor
    ''' output parameter's rows come back through ExecuteReader; any other output parameter takes the
    ''' returned row's column of the same name. Text runs as written, less an Oracle database link
    ''' suffix (name@link), since the stand-in database holds the linked objects too.
    ''' </summary>
    Public Class OracleCommand

        Public Property CommandText As String
        Public Property CommandType As CommandType = CommandType.Text
        Public Property Connection As OracleConnection
        Public ReadOnly Property Parameters As New OracleParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal sql As String, ByVal connection As OracleConnection)
            CommandText = sql
            Me.Connection = connection
        End Sub

        Private Function Build() As NpgsqlCommand
            Dim cmd As New NpgsqlCommand()
            ' With no Connection set this fails with a NullReferenceException, where
            ' System.Data.OracleClient throws InvalidOperationException.
            cmd.Connection = Connection.Inner
            Dim inputs As New List(Of String)
            For Each p As OracleParameter In Parameters.List
                If p.Direction = ParameterDirection.Input OrElse p.Direction = ParameterDirection.InputOutput Then
                    cmd.Parameters.Add(p.ToNpgsql())
                    inputs.Add(p.ParameterName & " => @" & p.ParameterName)
                End If
            Next
            If CommandType = CommandType.StoredProcedure Then
                cmd.CommandText = "SELECT * FROM " & CommandText & "(" & String.Join(", ", inputs) & ")"
            Else
                cmd.CommandText = Regex.Replace(CommandText, "(?<=\w)@[\w.]+", "")
            End If
            Return cmd
        End Function

        Public Function ExecuteReader() As OracleDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Function ExecuteReader(ByVal behavior As CommandBehavior) As OracleDataReader
            Return New OracleDataReader(Build().ExecuteReader(behavior))
        End Function

        Public Function ExecuteNonQuery() As Integer
            Dim cmd As NpgsqlCommand = Build()
            If CommandType <> CommandType.StoredProcedure Then
                Return cmd.ExecuteNonQuery()
            End If
            Using reader As NpgsqlDataReader = cmd.ExecuteReader()
                If reader.Read() Then
                    For Each p As OracleParameter In Parameters.List
                        If p.Direction <> ParameterDirection.Input AndAlso p.OracleType <> OracleType.Cursor Then
                            p.Value = reader(p.ParameterName)
                        End If
                    Next
                End If
            End Using
            Return -1
        End Function

    End Class

    ''' <summary>
    ''' Enumerable as data records, so that it can be a list control's DataSource.
    ''' </summary>
    Public Class OracleDataReader
        Implements IEnumerable

        Private ReadOnly Inner As NpgsqlDataReader

        Friend Sub New(ByVal reader As NpgsqlDataReader)
            Inner = reader
        End Sub

        Public ReadOnly Property FieldCount As Integer
            Get
                Return Inner.FieldCount
            End Get
        End Property

        Public ReadOnly Property HasRows As Boolean
            Get
                Return Inner.HasRows
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return Inner(name)
            End Get
        End Property

        Public Function Read() As Boolean
            Return Inner.Read()
        End Function

        Public Function GetValue(ByVal i As Integer) As Object
            Return Inner.GetValue(i)
        End Function

        Public Function GetInt32(ByVal i As Integer) As Integer
            Return Inner.GetInt32(i)
        End Function

        Public Function GetSchemaTable() As DataTable
            Return Inner.GetSchemaTable()
        End Function

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Inner.GetEnumerator()
        End Function

    End Class

End Namespace
