' Exports client contact rows from the CaseClientContact table into a CSV file where every field
' is quoted, after the user confirms. The target text box may hold either a folder or a full file
' path. A default file name is used when no name with an extension is given. Rows are read through
' an ODBC reader on the shared global connection, filtered by the inactive and email-only check
' boxes. The Finally block closes the writer, reader, command and connection, then can open the
' finished file.
Imports SeltaNia.MyUtils

Partial Public Class ucSeltaNia
    Inherits System.Windows.Forms.UserControl

    Public Enum gePriceType
        gprtStandard
        gprtFlat
        gprtPerItem
    End Enum
    Public Enum ActivityImportFormats
        CSV_Generic
        BizLog
    End Enum

#Region "Public Methods"

#Region "Client Contacts"

#Region "Export Methods"

    Public Sub ExportCC()

        Dim vResult As MsgBoxResult = MsgBoxResult.No
        Dim oCmd As Odbc.OdbcCommand
        Dim oRow As Data.DataRow
        Dim oDR As Odbc.OdbcDataReader
        Dim sSQL As String
        Dim oSW As System.IO.StreamWriter = Nothing
        Dim sFileName As String
        Dim sExportFolder As String = ""
        sFileName = ""
        oCmd = Nothing
        oDR = Nothing
        sSQL = ""
        Dim sLine As String = ""
        Dim aTempValues() As Object = Nothing
        Dim oValue As Object

        Try
            vResult = MsgBox("This will export Client Contacts to the selected folder. Continue?", MsgBoxStyle.YesNo, gMsgTitle)
            If vResult = MsgBoxResult.Yes Then
                Me.Cursor = Cursors.WaitCursor

                sExportFolder = IO.Path.GetFullPath(tbExportFolderCC.Text)
                sFileName = If(IO.Directory.Exists(sExportFolder), "", IO.Path.GetFileName(sExportFolder))
                If sFileName.Contains(".") Then sExportFolder = IO.Path.GetDirectoryName(sExportFolder)

                If Not IO.Directory.Exists(sExportFolder) Then
                    MsgBox("Please specify a valid Export Folder", MsgBoxStyle.Information, gMsgTitle)
                    Exit Sub
                End If
                If sFileName = "" OrElse Not sFileName.Contains(".") Then
                    sFileName = "BELNEREN_ClientContact_Export.csv"
                End If

                gDBConnection.Open()

                sSQL = "Select PeopleID as ClientID, Category, [Type], Name, Address, City, State, Zip As ZipCode , Email, Home, Office," &
                " Cellular As Cell, Fax, BirthDate From CaseClientContact "

                sSQL &= "Where PeopleID > 0 "
                If Not cbIncludeInactiveCC.Checked Then sSQL &= "And Active = 1 "
                If cbOnlyEmailCC.Checked Then sSQL &= "And Email Is Not Null And Email <> ''"

                sSQL &= "Order By Category, [Type] "

                oCmd = New Odbc.OdbcCommand(sSQL, gDBConnection)
                oDR = oCmd.ExecuteReader

                oSW = New IO.StreamWriter(sExportFolder & "\" & sFileName)
                sLine = ""

                ' Each schema-table row describes one result column and its first field holds the
                ' column name, so the header carries the SQL aliases such as ClientID and ZipCode.
                For Each oRow In oDR.GetSchemaTable().Rows
                    sLine = sLine & """" & oRow(0).ToString & ""","
                Next

                ' Drops the comma appended after the last quoted field.
                sLine = sLine.Substring(0, sLine.Length - 1)
                oSW.WriteLine(sLine)

                ' Sized to the field count so GetValues fills exactly one slot per column.
                ReDim aTempValues(oDR.FieldCount - 1)

                While oDR.Read
                    sLine = ""
                    oDR.GetValues(aTempValues)

                    For Each oValue In aTempValues
                        ' Embedded quotes are doubled for CSV, so 5"x7 is written as "5""x7";
                        ' DBNull values become empty strings.
                        sLine = sLine & """" & oValue.ToString.Replace("""", """""") & ""","
                    Next

                    sLine = sLine.Substring(0, sLine.Length - 1)
                    oSW.WriteLine(sLine)

                End While

            End If

        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            If oSW IsNot Nothing Then
                oSW.Close()
                oSW.Dispose()
            End If
            DotNetUtils.DisposeObject(oDR)
            DotNetUtils.DisposeObject(oCmd)
            MyODBC.CloseConn(gDBConnection, False)
            Me.Cursor = Cursors.Default
            ' The file opens only if the writer was created, so a declined prompt or invalid
            ' folder opens nothing; this also runs after a caught error once writing had begun.
            If cbAutoOpenCC.Checked AndAlso oSW IsNot Nothing Then
                DotNetUtils.LaunchProcess(sExportFolder & "\" & sFileName, Nothing, False, False, True, Nothing)
            End If
        End Try
    End Sub

#End Region

#End Region

#End Region

End Class
