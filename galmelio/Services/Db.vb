Imports System.Configuration
Imports System.Data
Imports Npgsql

Namespace GalmelioServices

    ''' <summary>
    ''' PostgreSQL access for the services: a connection a call, to the "Galmelio" connection string
    ''' of the host's configuration; the values go as the parameters @p0, @p1 and so on.
    ''' </summary>
    Friend NotInheritable Class Db

        Private Shared Function Command(sql As String, values As Object()) As NpgsqlCommand
            Dim conn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("Galmelio").ConnectionString)
            conn.Open()
            Dim cmd As New NpgsqlCommand(sql, conn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
            Next
            Return cmd
        End Function

        Public Shared Function Execute(sql As String, ParamArray values As Object()) As Integer
            Using cmd = Command(sql, values), conn = cmd.Connection
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>The first column of the first row, or Nothing.</summary>
        Public Shared Function Scalar(sql As String, ParamArray values As Object()) As Object
            Using cmd = Command(sql, values), conn = cmd.Connection
                Dim value = cmd.ExecuteScalar()
                Return If(value Is DBNull.Value, Nothing, value)
            End Using
        End Function

        Public Shared Function Query(Of T)(sql As String, read As Func(Of IDataRecord, T), ParamArray values As Object()) As List(Of T)
            Dim rows As New List(Of T)
            Using cmd = Command(sql, values), conn = cmd.Connection, reader = cmd.ExecuteReader()
                While reader.Read()
                    rows.Add(read(reader))
                End While
            End Using
            Return rows
        End Function

        ''' <summary>A column's value, Nothing for NULL.</summary>
        Public Shared Function Field(Of T)(record As IDataRecord, name As String) As T
            Dim value = record(name)
            Return If(value Is DBNull.Value, Nothing, CType(value, T))
        End Function

    End Class

End Namespace
