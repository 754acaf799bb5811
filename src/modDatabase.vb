Imports System.Data.Odbc
Imports SeltaNia.modDatabaseUpdate
Imports SeltaNia.MyUtils.MyODBC
Imports SeltaNia.MyUtils.DotNetUtils

''' <summary>
''' Brings the database schema up to version 1.14. When the DBVersion table exists its highest
''' recorded version is read. If that is below 1.14, or whenever a debugger is attached, Update runs
''' inside one transaction that also records 1.14. On failure the transaction is rolled back and the
''' error rethrown.
''' </summary>
Module modDatabase
    Public Function UpdateDB(ByVal DBCon As OdbcConnection, ByVal UserID As String) As Boolean
        Dim decDBVersion As Decimal = Nothing
        Dim trans As OdbcTransaction = Nothing
        Dim dbVer As classDBVersion = Nothing

        UpdateDB = False
        Try

            If Tables.DoesExist(DBCon, Nothing, gTablePrefix & "DBVersion", False) = True Then
                Try
                    ' No transaction has been started yet, so trans is still Nothing here.
                    dbVer = New classDBVersion(DBCon, gTablePrefix, trans)
                    decDBVersion = dbVer.MaxVersion
                Catch ex As Exception
                    DisplayError(ex, True)
                    decDBVersion = Nothing
                End Try
            Else
                decDBVersion = Nothing
            End If

            ' A missing table or a failed read leaves the Decimal as Nothing, which is 0, so the
            ' full update runs; a stored 1.13 also runs it.
            If decDBVersion < 1.14 OrElse Debugger.IsAttached = True Then
                trans = DBCon.BeginTransaction
                Update(DBCon, trans, decDBVersion)
                dbVer = New classDBVersion(DBCon, gTablePrefix, trans)
                dbVer.Add(1.14D, UserID)
                trans.Commit()
            End If
            UpdateDB = True
            ' The connection is closed on success, so callers must reopen it before using it.
            DBCon.Close()

        Catch ex As Exception
            Try
                If Not trans Is Nothing Then trans.Rollback()
            Catch ex2 As Exception
                MsgBox("Transaction Rollback Failed" & vbNewLine & ex2.ToString, MsgBoxStyle.Critical, gMsgTitle)
            End Try
            Throw
        Finally
            DisposeObject(dbVer)
        End Try
    End Function

End Module
