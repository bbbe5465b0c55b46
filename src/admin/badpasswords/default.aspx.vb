Partial Public Class admin_badpasswords_default
    Inherits System.Web.UI.Page

    Protected WithEvents RadGrid1 As RadGrid
    Protected BadPasswordTextBox As TextBox
    Protected WithEvents AddButton As LinkButton
    Protected ImportFileUpload As FileUpload
    Protected WithEvents ImportButton As LinkButton
    Protected WithEvents ExportButton As LinkButton
    Protected WithEvents GridActionsComboBox As RadComboBox
    ''' <summary>
    ''' Path of the XML file that holds the list; every load and save maps it afresh, so each
    ''' request reads the file again rather than keeping the list between requests.
    ''' </summary>
    Const DataFile As String = "~/App_Data/BadPasswords.xml"

    Private Function LoadBadPasswords() As DataTable
        Dim data As New DataSet
        ' The file carries its own schema because SaveBadPasswords writes it, and the Rows.Find in
        ' RadMenu1_ItemClick needs the primary key that schema supplies; Tables(0) requires the
        ' file to hold at least one table.
        data.ReadXml(Server.MapPath(DataFile))
        Return data.Tables(0)
    End Function

    Private Sub SaveBadPasswords(table As DataTable)
        ' WriteSchema keeps the column types and key for the next ReadXml, and Rebind makes the
        ' grid fetch the list again through NeedDataSource.
        table.DataSet.WriteXml(Server.MapPath(DataFile), XmlWriteMode.WriteSchema)
        RadGrid1.Rebind()
    End Sub

    ' Adds the trimmed password with the next free BadPasswordID, unless it is blank or listed.
    Private Sub AddBadPassword(table As DataTable, password As String)
        password = password.Trim()
        If password = "" Then Return
        ' The new ID is one more than the largest existing one, so IDs 3, 7 and 5 give 8, and an
        ' empty table gives 1; gaps left by deletions are not reused.
        Dim id As Short = 0
        For Each row As DataRow In table.Rows
            If row("BadPassword") = password Then Return
            id = Math.Max(id, CShort(row("BadPasswordID")))
        Next
        ' The values are added by position, so the table must list the ID column before the
        ' password column.
        table.Rows.Add(id + 1, password)
    End Sub

    Private Sub SetPageSize(size As Integer)
        ' A size of zero or less turns paging off and shows every row; any size change returns to
        ' the first page.
        RadGrid1.AllowPaging = size > 0
        If size > 0 Then RadGrid1.PageSize = size
        RadGrid1.CurrentPageIndex = 0
        RadGrid1.Rebind()
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The cookie's text is converted to an Integer on the way in, and only the first request
        ' reads it, so postbacks keep the size held in view state.
        If Not IsPostBack AndAlso Request.Cookies("BadPasswordsPageSize") IsNot Nothing Then SetPageSize(Request.Cookies("BadPasswordsPageSize").Value)
    End Sub

    Protected Sub RadGrid1_NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs) Handles RadGrid1.NeedDataSource
        RadGrid1.DataSource = LoadBadPasswords()
    End Sub

    Protected Sub RadMenu1_ItemClick(sender As Object, e As RadMenuEventArgs)
        If e.Item.Text = "Delete Bad Password" Then
            Dim table = LoadBadPasswords()
            ' The menu sits inside a grid row, so its naming container is that row, whose key
            ' value finds the data row; a deleted row is left out when the file is written.
            table.Rows.Find(DirectCast(sender.NamingContainer, GridDataItem).GetDataKeyValue("BadPasswordID")).Delete()
            SaveBadPasswords(table)
        End If
    End Sub

    Protected Sub AddButton_Click(sender As Object, e As EventArgs) Handles AddButton.Click
        Dim table = LoadBadPasswords()
        AddBadPassword(table, BadPasswordTextBox.Text)
        SaveBadPasswords(table)
        ' This jumps to the page holding the last row: 12 rows at 10 a page give 11 \ 10 = 1, the
        ' second page; it does so even when nothing was added.
        RadGrid1.CurrentPageIndex = (table.Rows.Count - 1) \ RadGrid1.PageSize
    End Sub

    ' Takes a file as Export writes it: a header line, then one password a line.
    Protected Sub ImportButton_Click(sender As Object, e As EventArgs) Handles ImportButton.Click
        Dim table = LoadBadPasswords()
        ' Splitting on line feeds alone and then trimming also handles CRLF endings; the first
        ' line is dropped whatever it says.
        For Each line In New StreamReader(ImportFileUpload.FileContent).ReadToEnd().Split(ControlChars.Lf).Skip(1)
            line = line.Trim()
            ' A quoted value loses its outer quotes and has doubled quotes halved, so "say ""hi"""
            ' becomes say "hi"; the length check keeps a lone quote character from being cut to
            ' nothing.
            If line.Length > 1 AndAlso line.StartsWith("""") AndAlso line.EndsWith("""") Then line = line.Substring(1, line.Length - 2).Replace("""""", """")
            AddBadPassword(table, line)
        Next
        SaveBadPasswords(table)
    End Sub

    Protected Sub ExportButton_Click(sender As Object, e As EventArgs) Handles ExportButton.Click
        Response.ContentType = "text/csv"
        Response.AddHeader("Content-Disposition", "attachment; filename=BadPasswords.csv")
        Response.Write("""Password""" & vbCrLf)
        For Each row As DataRow In LoadBadPasswords().Rows
            ' Each password is quoted with inner quotes doubled, which is exactly what
            ' ImportButton_Click undoes.
            Response.Write("""" & row("BadPassword").Replace("""", """""") & """" & vbCrLf)
        Next
        ' Ending the response here keeps the page's HTML from being appended to the CSV.
        Response.End()
    End Sub

    Protected Sub GridActionsComboBox_SelectedIndexChanged(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs) Handles GridActionsComboBox.SelectedIndexChanged
        If e.Value = "Save" Then
            ' A page size of 0 is stored when paging is off, and SetPageSize reads 0 back as "no
            ' paging".
            Response.Cookies.Add(New HttpCookie("BadPasswordsPageSize", If(RadGrid1.AllowPaging, RadGrid1.PageSize, 0)) With {.Expires = Date.Now.AddYears(1)})
        ElseIf IsNumeric(e.Value) Then
            ' Any numeric value becomes the page size, and other values besides "Save" are
            ' ignored.
            SetPageSize(e.Value)
        End If
    End Sub
End Class
