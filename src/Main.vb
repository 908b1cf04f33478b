Imports System.Data.SqlClient
Imports System.IO

Public Class Main

    Dim sConnStr As String = ""
    Dim sSQL As String
    Dim sqlWriter As StreamWriter

    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sCS_company As String
        Dim bSite As Boolean
        Dim connectionString As String
        Dim stringEndPosition As Integer
        Dim semicolonPosition As Integer
        Dim smComm As New SqlCommand
        Dim sComm As New SqlCommand
        Dim sConn As New SqlConnection
        Dim sDataReader As SqlDataReader
        Dim lvwItem As ListViewItem
        Dim nCtr As Integer
        Dim nCol As Integer

        Me.Icon = My.Resources.Perennial

        ' The dialog blocks until closed, and its values are read before it is disposed of below.
        SelectParams.ShowDialog()
        sConnStr = SelectParams.ConnectionString

        ' From here on, any error is logged and shown in a message box; the log stays open for Export and Exit.
        On Error GoTo errorHandler
        ' CreateText overwrites Log.txt in the current directory on every run.
        sqlWriter = File.CreateText("Log.txt")
        sqlWriter.WriteLine("Master connection: " & SelectParams.MastConnStr)
        sqlWriter.WriteLine("")
        sqlWriter.WriteLine("Database connection: " & sConnStr)
        sqlWriter.WriteLine("")
        sCS_company = SelectParams.CS_company
        bSite = SelectParams.bSite
        SelectParams.Close()

        'Get the database name from the SedonaOffice connection string
        stringEndPosition = InStr(sConnStr, "Initial Catalog=") + 15
        ' InStr is 1-based and Substring is 0-based. For "Initial Catalog=ABC;" InStr gives 1, so
        ' the start is 16, the 0-based index of "A". The semicolon is found at 20 and becomes 19,
        ' giving Substring(16, 3) = "ABC". Without a semicolon after the name the length is
        ' negative and the error handler runs.
        semicolonPosition = InStr(stringEndPosition, sConnStr, ";") - 1
        Dim dbname As String = sConnStr.Substring(stringEndPosition, semicolonPosition - stringEndPosition)

        'Connect to SedonaOffice
        sConn.ConnectionString = sConnStr
        sConn.Open()

        'Get the SS_Integration record for manitou so we can connect to manitou
        sSQL = "Select " & vbNewLine & _
               "Description,Server_Name, DatabaseName, SQL_User, SQL_Password" & vbNewLine & _
               "from SS_Integration" & vbNewLine & _
               "where Description = 'Manitou'"
        smComm.CommandText = sSQL
        smComm.CommandType = CommandType.Text
        smComm.Connection = sConn

        Standby.Show()
        ' This lets the Standby form paint before the blocking query runs.
        Application.DoEvents()

        sDataReader = smComm.ExecuteReader
        If sDataReader.HasRows Then
            'Connect to the manitou SQL database using the SS_Integration record
            sDataReader.Read()
            sqlWriter.WriteLine("Manitou connection: " & sDataReader(0) & ", " & sDataReader(1) & ", " & sDataReader(2) & ", " & sDataReader(3) & ", ********")
            sqlWriter.WriteLine("")

            'Read the SQL query from the SQL.txt file
            'To change the query open the txt file and change it in there
            Using reader As StreamReader = New StreamReader("SQL.txt")
                sSQL = reader.ReadToEnd
            End Using

            'Change the database names to query the correct database
            'Depends if the server is local or remote
            If sDataReader(1) = "localhost" Then
                ' A doubled "]" keeps a name containing "]" inside its brackets. A local server
                ' needs only the database part.
                sSQL = sSQL.Replace("manitou..", "[" & sDataReader(2).ToString.Replace("]", "]]") & "].dbo.")
            Else
                ' A remote server becomes the first part of a four-part name,
                ' server.database.dbo.object.
                sSQL = sSQL.Replace("manitou..", "[" & sDataReader(1).ToString.Replace("]", "]]") & "].[" & sDataReader(2).ToString.Replace("]", "]]") & "].dbo.")
            End If
            sSQL = sSQL.Replace("SedonaOffice.dbo.", "[" & dbname.Replace("]", "]]") & "].dbo.")
            ' SQL.txt must contain these placeholder comments exactly, or the replacements
            ' silently do nothing.
            sSQL = sSQL.Replace("/*CS Select*/", "and y.Alarm_Company_Id in (" & sCS_company & ")")
            ' bSite links on the site link to CONTID. Otherwise it links on the system link to
            ' SERIALNO-COMMSNO.
            If bSite Then
                sSQL = sSQL.Replace("/*Join*/", "on s.SiteLink = m.CONTID")
                sSQL = sSQL.Replace("/*Where1*/", "m.CONTID is null")
                sSQL = sSQL.Replace("/*Where2*/", "s.SiteLink is null")
            Else
                sSQL = sSQL.Replace("/*Join*/", "on s.SystemLink = m.SERIALNO + '-' + m.COMMSNO")
                sSQL = sSQL.Replace("/*Where1*/", "m.TXID is null")
                sSQL = sSQL.Replace("/*Where2*/", "s.Alarm_Account is null")
            End If

            sqlWriter.WriteLine(sSQL)
            sqlWriter.WriteLine("")
        Else
            sqlWriter.WriteLine("No integration record found")
            sqlWriter.WriteLine("")
        End If
        sDataReader.Close()

        'The connection to the manitou DB is done, now there is an sSQL query in memory we can execute using the SedonaOffice connection
        sComm.CommandText = sSQL
        sComm.CommandType = CommandType.Text
        sComm.Connection = sConn

        sDataReader = sComm.ExecuteReader
        sqlWriter.WriteLine("Query executed")

        'Here we setup the column headers and column widths depending on what we read from the sql database
        If sDataReader.HasRows Then
            ' The designer columns are replaced only when rows come back.
            lsvOutput.Columns.Clear()
            Using g As Graphics = Me.CreateGraphics()
                For nCol = 0 To sDataReader.VisibleFieldCount - 1
                    lsvOutput.Columns.Add(sDataReader.GetName(nCol))
                    ' Width is the header text width plus 10 pixels of padding.
                    lsvOutput.Columns(nCol).Width = g.MeasureString(lsvOutput.Columns(nCol).Text, lsvOutput.Font).Width + 10
                Next
            End Using
            Do While sDataReader.Read
                'Add the first item to the listview
                lvwItem = lsvOutput.Items.Add(sDataReader(0).ToString)
                'Add all the other subitems on to it.
                For nCtr = 1 To sDataReader.VisibleFieldCount - 1
                    lvwItem.SubItems.Add(sDataReader(nCtr).ToString)
                Next
            Loop
        End If
        sqlWriter.WriteLine("Data displayed")

        sDataReader.Close()
        sConn.Close()

        Standby.Close()
        Exit Sub

errorHandler:
        sqlWriter.WriteLine(Err.Number.ToString)
        sqlWriter.WriteLine(Err.Description)
        sqlWriter.WriteLine(Err.Source)
        Standby.Close()
        MsgBox(Err.Description)
        sqlWriter.Flush()
        sConn.Close()
    End Sub

    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExport.Click
        Dim nCtr As Integer
        Dim nCol As Integer
        ' The closing quote, comma and opening quote go between fields. Columns A, B, C give
        ' "A","B","C".
        Dim cDelim As String = ""","""
        Dim cQuote As String = """"

        sqlWriter.WriteLine("Export started")
        Dim saveFileDialog1 As New SaveFileDialog()
        saveFileDialog1.Filter = "csv files (*.csv)|*.csv|All files (*.*)|*.*"
        saveFileDialog1.FilterIndex = 1
        saveFileDialog1.RestoreDirectory = True

        If saveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Using exportWriter As StreamWriter = File.CreateText(saveFileDialog1.FileName)
                exportWriter.Write(cQuote & lsvOutput.Columns(0).Text.Replace(cQuote, cQuote & cQuote) & cDelim)
                For nCol = 1 To lsvOutput.Columns.Count - 2
                    exportWriter.Write(lsvOutput.Columns(nCol).Text.Replace(cQuote, cQuote & cQuote) & cDelim)
                Next
                exportWriter.WriteLine(lsvOutput.Columns(lsvOutput.Columns.Count - 1).Text.Replace(cQuote, cQuote & cQuote) & cQuote)
                For nCtr = 0 To lsvOutput.Items.Count - 1
                    exportWriter.Write(cQuote & lsvOutput.Items(nCtr).Text.Replace(cQuote, cQuote & cQuote) & cDelim)
                    For nCol = 1 To lsvOutput.Columns.Count - 2
                        exportWriter.Write(lsvOutput.Items(nCtr).SubItems(nCol).Text.Replace(cQuote, cQuote & cQuote) & cDelim)
                    Next
                    ' Every item must have a subitem for each column.
                    exportWriter.WriteLine(lsvOutput.Items(nCtr).SubItems(lsvOutput.Columns.Count - 1).Text.Replace(cQuote, cQuote & cQuote) & cQuote)
                Next
                sqlWriter.WriteLine("Export complete")
            End Using
            MsgBox("Export complete")
        End If
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        sqlWriter.Close()
        Me.Close()
    End Sub

    Private Sub Main_FormClosed(ByVal sender As System.Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Closing the window without Exit still writes out the rest of the log.
        sqlWriter.Close()
    End Sub
End Class
