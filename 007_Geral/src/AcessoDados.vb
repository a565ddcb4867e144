Option Explicit On
Imports System.Data.SqlClient
''' <summary>
''' SQL Server access on the connection string in ConectionString (spelled as the callers spell
''' it). Each call opens its own connection and closes it before returning.
''' </summary>
Public Class AcessoDados

    Private myConectionString As String = String.Empty

    Public Property ConectionString As String
        Get
            Return myConectionString
        End Get
        Set(ByVal value As String)
            myConectionString = value
        End Set
    End Property

    ''' <summary>
    ''' The rows of the SELECT. The columns are there even when no row comes back, so callers can
    ''' NewRow() on an empty result. On error the message is shown and the table comes back empty.
    ''' </summary>
    Public Function DataTable_Get(ByVal sSql As String) As DataTable
        Dim dt As New DataTable
        Try
            Using cn As New SqlConnection(myConectionString)
                Using da As New SqlDataAdapter(sSql, cn)
                    da.Fill(dt)
                End Using
            End Using
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "AcessoDados")
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Writes the added, changed and deleted rows of dt to the table that sSql selects from,
    ''' through the INSERT, UPDATE and DELETE commands the command builder makes from that SELECT
    ''' (the table needs a primary key for UPDATE and DELETE).
    ''' </summary>
    Public Function DataTable_Set(ByVal dt As DataTable, ByVal sSql As String) As Boolean
        Try
            Using cn As New SqlConnection(myConectionString)
                Using da As New SqlDataAdapter(sSql, cn)
                    Using cb As New SqlCommandBuilder(da)
                        da.Update(dt)
                    End Using
                End Using
            End Using
            Return True
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "AcessoDados")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs one statement or batch. A failing statement gives False and no message, so a caller
    ''' can try a change that may already be made.
    ''' </summary>
    Public Function ExecutaSql(ByVal sSql As String) As Boolean
        Try
            Using cn As New SqlConnection(myConectionString)
                cn.Open()
                Using cmd As New SqlCommand(sSql, cn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs the statements in order in one transaction: all are kept, or, when one fails, none is
    ''' and the result is False.
    ''' </summary>
    Public Function ExecutaSqlEmTransacao(ByVal lSql As List(Of String)) As Boolean
        Try
            Using cn As New SqlConnection(myConectionString)
                cn.Open()
                ' A transaction left without Commit is rolled back when it is disposed.
                Using tr As SqlTransaction = cn.BeginTransaction()
                    For Each sSql As String In lSql
                        Using cmd As New SqlCommand(sSql, cn, tr)
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    tr.Commit()
                End Using
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
