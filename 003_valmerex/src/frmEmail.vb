''' <summary>
''' Windows form that edits the email settings kept in the single tblemail row whose recid is 1. On
''' load it reads that row into the text boxes and the send checkbox. On Update it reads the boxes
''' back, shortens and quote-escapes them, and writes the row with a fixed subject and body. Load
''' and Update share no fields and meet only through that database row. Close shuts the form.
''' </summary>
Public Class frmEmail


    Private Sub frmEmail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'get current database settings and display 

        Dim sqltext As String = ""
        Dim dt As DataTable
        Dim errmess As String
        Dim sendemail As Integer

        sqltext = " SELECT smtpservername, smtpusername, smtppassword, fromaddress, toaddress, emailsubject, sendemail FROM tblemail WHERE recid = 1 "

        dt = dbHelper.DataTable(sqltext)

        ' dbHelper reports failure through errorMessage rather than an exception; an empty string
        ' means the query succeeded, and on failure the boxes are left blank.
        errmess = dbHelper.errorMessage
        If errmess <> "" Then
            MessageBox.Show("Error in retrieving data for email " & errmess, "Error")
            Return
        End If

        ' If no row has recid 1, the boxes stay empty and the checkbox keeps its designer state.
        If dt.Rows.Count = 1 Then
            Me.txtSMTPServername.Text = dt.Rows(0)("smtpservername").ToString
            Me.txtSMTPUsername.Text = dt.Rows(0)("smtpusername").ToString
            Me.txtSMTPPassword.Text = dt.Rows(0)("smtppassword").ToString
            Me.txtFromAddress.Text = dt.Rows(0)("fromaddress").ToString
            Me.txtToAddress.Text = dt.Rows(0)("toaddress").ToString
            sendemail = CInt(dt.Rows(0)("sendemail"))

            ' Only a stored value of exactly 1 ticks the box; 0, 2 or any other number leaves it
            ' unticked.
            If sendemail = 1 Then
                Me.chkSendEmails.Checked = True
            Else
                Me.chkSendEmails.Checked = False
            End If

        End If

        Return

    End Sub

    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        Dim errmess As String = ""
        Dim sqltext, subject, sendemail As String
        Dim smtpserver As String = ""
        Dim smtpuser As String = ""
        Dim smtppass As String = ""
        Dim fromaddress As String = ""
        Dim toaddress As String = ""
        Dim emailbody As String = ""
        Dim databaserecsaffected As Integer
        Dim sendem As Boolean = False

        emailbody = ""
        subject = ""
        ' This default of 1 is what gets written if an exception stops the Try block before the
        ' checkbox is read.
        sendemail = "1"
        smtpserver = ""

        Try

            smtpserver = Me.txtSMTPServername.Text
            smtpuser = Me.txtSMTPUsername.Text
            smtppass = Me.txtSMTPPassword.Text
            fromaddress = Me.txtFromAddress.Text
            toaddress = Me.txtToAddress.Text

            ' The caps apply to the typed text, before quotes are doubled, so a doubled quote is
            ' never cut in half.
            If smtpserver.Length > 50 Then
                smtpserver = smtpserver.Substring(0, 50)
            End If
            If smtpuser.Length > 50 Then
                smtpuser = smtpuser.Substring(0, 50)
            End If
            If smtppass.Length > 50 Then
                smtppass = smtppass.Substring(0, 50)
            End If
            If fromaddress.Length > 100 Then
                fromaddress = fromaddress.Substring(0, 100)
            End If
            If toaddress.Length > 100 Then
                toaddress = toaddress.Substring(0, 100)
            End If

            If smtpserver <> "" Then
                ' Doubling single quotes keeps each value inside its quoted SQL literal: O'Neil
                ' becomes O''Neil.
                smtpserver = Replace(smtpserver, "'", "''")
            End If

            If smtpuser <> "" Then
                smtpuser = Replace(smtpuser, "'", "''")
            End If

            If smtppass <> "" Then
                smtppass = Replace(smtppass, "'", "''")
            End If

            If fromaddress <> "" Then
                fromaddress = Replace(fromaddress, "'", "''")
            End If

            If toaddress <> "" Then
                toaddress = Replace(toaddress, "'", "''")
            End If

            ' The subject and body are fixed and overwrite whatever the row held before.
            emailbody = "log file"
            subject = "valmerex"

            sendem = Me.chkSendEmails.Checked()

            If sendem = True Then
                sendemail = "1"
            Else
                sendemail = "0"
            End If

        Catch ex As Exception
            ' After this message the code still falls through to the UPDATE, using whatever values
            ' were gathered before the error.
            errmess = ex.Message
            MessageBox.Show("Error " & errmess, "Error")
        End Try

        ' SendEmail is written unquoted because it is always the numeric text 1 or 0.
        sqltext = " UPDATE tblEmail " & _
        "SET SMTPServername = '" & smtpserver & "', " & _
        "SMTPUsername = '" & smtpuser & "', " & _
        "SMTPPassword = '" & smtppass & "', " & _
        "FromAddress = '" & fromaddress & "', " & _
        "ToAddress = '" & toaddress & "', " & _
        "EmailSubject = '" & subject & "', " & _
        "Body = '" & emailbody & "', " & _
        "SendEmail = " & sendemail & _
        " WHERE recid = 1 "

        ' The affected-row count is not checked, so success is judged only by errorMessage being
        ' empty.
        databaserecsaffected = dbHelper.ExecuteSQL(sqltext)

        errmess = dbHelper.errorMessage
        If errmess <> "" Then
            MessageBox.Show("Error in updating database " & errmess, "Error")
            Return
        End If

        MessageBox.Show("Details updated", "Updated")
        Return

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Me.Close()
        Return

    End Sub
End Class
