''' <summary>
''' Searches either edk_log by Mitarbeiternr or edk_data by TG number, and lists each matching row
''' as its rowid and insert timestamp, newest first. Clicking a list entry reloads that row from the
''' same table, writes its xmldata bytes to a file in the chosen temp directory and shows that file
''' as plain text. Both handlers refill the shared edk_data dataset, and the listedlog flag carries
''' the table choice from the search to the click.
''' </summary>
Public Class Form1
    Dim edk_data As New DataSet
    ''' <summary>
    ''' True when the current list came from edk_log; it is read by ListBox1_Click instead of the
    ''' radio button, so changing the selection after searching does not change the table queried.
    ''' </summary>
    Dim listedlog As Boolean
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim dbconnect As New SqlClient.SqlConnection
        Dim selectstring As String
        If RadioButton1.Checked Then
            selectstring = "select * from edk_log where mitarbeiternr = @nr order by insert_timestamp desc"
        Else
            selectstring = "select * from edk_data where tgnummer = @nr order by insert_timestamp desc"
        End If
        Dim edkdataadapter As New SqlClient.SqlDataAdapter(selectstring, dbconnect)
        edkdataadapter.SelectCommand.Parameters.AddWithValue("@nr", txtMaNr.Text)
        Dim edkdatacommandbuilder As New SqlClient.SqlCommandBuilder(edkdataadapter)
        dbconnect.ConnectionString = txtConnstring.Text
        dbconnect.Open()
        ' Clearing first keeps Tables(0) as the result of this query alone.
        edk_data.Tables.Clear()
        Try
            edkdataadapter.Fill(edk_data, "EDK_Data")
        Finally
            dbconnect.Close()
        End Try
        ' Reached only if Fill succeeded, so a failed search keeps the previous table choice.
        listedlog = RadioButton1.Checked
        ListBox1.Items.Clear()
        For i = 0 To edk_data.Tables(0).Rows.Count - 1
            ' The "rowid - timestamp" format is parsed back by ListBox1_Click, which relies on the
            ' hyphen.
            ListBox1.Items.Add(edk_data.Tables(0).Rows(i).Item("rowid") & " - " & edk_data.Tables(0).Rows(i).Item("Insert_TimeStamp"))
        Next i
        edkdataadapter = Nothing
        edkdatacommandbuilder = Nothing
        dbconnect = Nothing
    End Sub
    Private Sub ListBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.Click
        Dim pos As Integer
        Dim teststring As String
        teststring = ListBox1.SelectedItem
        ' InStr is 1-based, so for "123 - ..." pos is 5 and Substring(0, 4) keeps "123 " with its
        ' trailing space; with no selection InStr returns 0 and the handler exits.
        pos = InStr(teststring, "-")
        If pos < 1 Then Exit Sub
        teststring = teststring.Substring(0, pos - 1)

        Dim dbconnect As SqlClient.SqlConnection
        Dim selectstring As String
        ' The rowid is looked up in the table the entries were listed from.
        If listedlog Then
            selectstring = "select * from edk_log where rowid = @rowid"
        Else
            selectstring = "select * from edk_data where rowid = @rowid"
        End If
        dbconnect = New SqlClient.SqlConnection
        Dim edkdataadapter As New SqlClient.SqlDataAdapter(selectstring, dbconnect)
        edkdataadapter.SelectCommand.Parameters.AddWithValue("@rowid", teststring)
        Dim edkdatacommandbuilder As New SqlClient.SqlCommandBuilder(edkdataadapter)
        dbconnect.ConnectionString = txtConnstring.Text
        dbconnect.Open()
        edk_data.Tables.Clear()
        Try
            edkdataadapter.Fill(edk_data, "EDK_Data")
        Finally
            dbconnect.Close()
        End Try
        ' If the row no longer exists, the text box keeps its previous content.
        If edk_data.Tables(0).Rows.Count = 0 Then Exit Sub

        Dim datarow As DataRow
        Dim myVal() As Byte
        datarow = edk_data.Tables(0).Rows(0)
        myVal = datarow.Item("xmldata")
        Dim l As Long
        ' UBound returns the last index, so a 10-byte value gives 9 and l + 1 writes all 10 bytes.
        l = UBound(myVal)
        Dim fr As IO.FileStream
        ' FileMode.Create overwrites the same file on every click.
        fr = New IO.FileStream(TxtTempDir.Text & "\edkfile.txt", IO.FileMode.Create, IO.FileAccess.Write)
        fr.Write(myVal, 0, l + 1)
        fr.Close()
        fr = Nothing
        edkdataadapter = Nothing
        edkdatacommandbuilder = Nothing
        dbconnect = Nothing
        RichTextBox1.LoadFile(TxtTempDir.Text & "\edkfile.txt", RichTextBoxStreamType.PlainText)


    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        Label3.Text = "Ma-Nr"
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        Label3.Text = " TG-Nummer"
    End Sub
End Class
