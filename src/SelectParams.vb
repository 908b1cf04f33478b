Imports System.Data.SqlClient

Public Class SelectParams
    Public MastConnStr, ConnectionString, CS_company As String
    Public bSite As Boolean

    ''' <summary>
    ''' Order matters: the list must be filled and an item selected before OpenCompany, which reads
    ''' the selection to build ConnectionString.
    ''' </summary>
    Private Sub Start_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Get the location of connection string
        MastConnStr = GetMaster()
        ' Fill the company list
        Fill_Company_List(MastConnStr)
        ' With no companies there is nothing to select or open
        If lstcompanies.Items.Count = 0 Then Exit Sub
        ' Default to first company
        lstcompanies.SelectedItem = lstcompanies.Items(0)
        ' Open that company
        OpenCompany()
        ' Fill monitored company list
        Fill_CS_Company_List(ConnectionString)
        CS_company = "" ' No company selected
    End Sub

    Private Function GetMaster() As String
        Dim mServer As String
        mServer = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Qualelix Development Company\Client", "ServerName", Nothing)
        Return "Data Source=" + mServer + ";Initial Catalog=QualelixMaster;User ID=QualelixUser;Pwd=YOUR_PASSWORD"
    End Function

    Private Sub Fill_Company_List(MasterConn As String)
        '********************************************************************************************************
        '                   Fill Company Dialog on Start Up
        '********************************************************************************************************

        Dim sel_company, company_connection As String
        sel_company = "select " & vbCrLf
        sel_company &= "CompanyName," & vbCrLf
        sel_company &= "ComputerName," & vbCrLf
        sel_company &= "DataSource" & vbCrLf
        sel_company &= "from Company" & vbCrLf

        ' Open the database
        Using SQLconnection1 As New SqlConnection(MasterConn)
            Dim SQLcommand1 As New SqlCommand(sel_company, SQLconnection1)
            SQLconnection1.Open()
            Dim reader1 As SqlDataReader = SQLcommand1.ExecuteReader

            ' grab the results
            Do While reader1.Read
                ' Each row becomes a connection for that company, with ComputerName as the server
                ' and DataSource as the catalog.
                company_connection = "Data Source=" & reader1(1) & ";Initial Catalog=" & reader1(2) & ";User ID=QualelixUser;Pwd=YOUR_PASSWORD"
                lstcompanies.Items.Add(New CompTag(reader1(0), company_connection))
            Loop
        End Using
    End Sub

    Private Sub Fill_CS_Company_List(localConn As String)
        '****************************************************************************************************
        '                   Fill Company Dialog for Monitoring Companies
        '****************************************************************************************************

        ' Get rid of anything currently in the listview
        lsvCompanies.Items.Clear()
        ' Columns are cleared too, so reloading on each company change doesn't stack extra
        ' columns.
        lsvCompanies.Columns.Clear()

        lsvCompanies.Columns.Add("Company", "Company", 300)

        Dim sel_company As String
        Dim item As ListViewItem

        sel_company = "select " & vbCrLf
        sel_company &= "Alarm_Company_Code," & vbCrLf
        sel_company &= "Description," & vbCrLf
        sel_company &= "Alarm_Company_Id" & vbCrLf
        sel_company &= "from CS_Alarm_Company" & vbCrLf
        ' Rows whose Inactive is NULL are also left out, since a comparison with NULL is never
        ' true.
        sel_company &= "Where Inactive <> 'Y' and Alarm_Company_Id <> 1" & vbCrLf

        ' Open the database
        Using conn As New SqlConnection(localConn)
            Dim SQLcommand1 As New SqlCommand(sel_company, conn)
            conn.Open()
            Dim reader1 As SqlDataReader = SQLcommand1.ExecuteReader

            ' grab the results
            Do While reader1.Read
                item = lsvCompanies.Items.Add(reader1(0) & " - " & reader1(1))
                ' The Alarm_Company_Id kept here is what OpenCSCompany joins into CS_company.
                item.Tag = reader1(2)
            Loop
        End Using
    End Sub

    ''' <summary>
    ''' Pooling is turned off for the chosen company, and reloading the monitoring list drops any
    ''' ticks.
    ''' </summary>
    Private Sub OpenCompany()
        ' Open full connection string, once a company is selected
        If lstcompanies.SelectedItems.Count = 0 Then Exit Sub
        ConnectionString = lstcompanies.SelectedItems(0).Tag & ";Pooling=False;"
        Fill_CS_Company_List(ConnectionString)
    End Sub

    Private Sub lstcompanies_Click(sender As Object, e As EventArgs) Handles lstcompanies.Click
        ' When the selected company is changed open it
        OpenCompany()
    End Sub

    Private Sub lsvCompanies_DoubleClick(sender As Object, e As EventArgs) Handles lsvCompanies.DoubleClick
        ' Reload the selected company's monitoring companies
        OpenCompany()
    End Sub

    Private Sub OpenCSCompany()
        ' Which companies are selected
        Dim item As ListViewItem

        CS_company = ""

        For Each item In lsvCompanies.Items
            If item.Checked Then
                ' Ticked ids 3 and 7 give "3, 7, ", which is trimmed below to "3, 7".
                CS_company = CS_company & item.Tag & ", "
            End If
        Next
        ' Set before the empty check, so the level is kept even when nothing is ticked.
        bSite = RadioButton1.Checked
        ' None selected
        If CS_company = "" Then
            ' With nothing ticked the dialog stays open and CS_company stays empty.
            Exit Sub
        End If
        ' strip off the last comma
        CS_company = CS_company.Substring(0, CS_company.Length - 2)

        ' Hidden, not closed, so the form and its public fields stay readable. The result ends ShowDialog with
        ' the other forms enabled again, which Mono does only when a result is set.
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Open selected monitoring companies or cancel
        OpenCSCompany()
    End Sub

    ''' <summary>
    ''' End stops the whole application, not just this dialog.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        End
    End Sub
End Class
