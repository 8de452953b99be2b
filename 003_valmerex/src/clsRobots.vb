Imports System
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Configuration

''' <summary>
''' Builds the comma-separated list of paths disallowed for the wildcard user-agent in a site's
''' robots file.
''' </summary>
Public Class clsRobots
    Public Event DisplayURL(ByVal url As String, ByVal state As Boolean)

    Private m_siteRoot As String
    Private m_robotFileName As String
    Private m_site As Integer

    Private m_strConnect As String


    Private m_strWindows_Username As String
    Private m_strWindows_Password As String
    Private m_strWindows_Domain As String
    Private m_bolWindowsAuth As Boolean

    ' Set up the robots 
    Public Sub New(ByVal SiteRoot As String, _
                   ByVal RobotFileName As String, _
                   ByVal recid As Integer, _
                   ByVal Windows_Username As String, _
                    ByVal Windows_Password As String, _
                    ByVal Windows_Domain As String, _
                    ByVal WindowsAuth As Boolean)

        m_strConnect = databaseConnection

        m_site = recid

        ' SiteRoot must not be empty. The trailing slash makes root plus file name one path, so
        ' "site" and "robots.txt" give "site/robots.txt".
        If SiteRoot.Substring(SiteRoot.Length - 1, 1) = "/" Then
            m_siteRoot = SiteRoot
        Else
            m_siteRoot = SiteRoot + "/"
        End If
        m_robotFileName = RobotFileName
        m_strWindows_Username = Windows_Username
        m_strWindows_Password = Windows_Password
        m_strWindows_Domain = Windows_Domain
        m_bolWindowsAuth = WindowsAuth
    End Sub

    ''' <summary>
    ''' Returns the site's userobots value, or 0 when the query reports an error. The site's row
    ''' must exist, because row 0 is read without a count check.
    ''' </summary>
    Private Function useRobots() As Integer

        Dim strError As String = ""

        Dim intSelected As Integer = 0

        Dim dt As System.Data.DataTable

        Dim strSQL = "SELECT userobots FROM tblDefineSite WHERE recid = " & m_site

        dt = dbHelper.DataTable(strSQL)
        strError = dbHelper.errorMessage

        If strError = "" Then
            intSelected = dt.Rows(0)("userobots")
        Else
            ' Errors are logged only when loggingState is the string "true", both to the table and
            ' to error_<site>.txt in the current directory.
            If loggingState = "true" Then
                Dim o_log As New clsLogTable
                o_log.AddToTable("Error in getting configuration [clsRobots, UserRobots]", strError)
                Dim o_logfile As New clsLogToTextFile
                o_logfile.AddText("Error in getting configuration [clsRobots, UserRobots] " & strError & vbCrLf, CurDir() & "\error_" & m_site & ".txt")

            End If
        End If

        Return intSelected

    End Function

    Public Function LoadRobots() As String
        ' Opens the robot.txt file
        ' determines which disallows are part of the user-agent
        ' builds a Sub string of the disallow directories



        If useRobots() <> 1 Then
            ' Any value other than 1 turns robots handling off and yields an empty list.
            Return ""
        End If


        ' Instantiate Win32Wininet to perform text extraction from URLs.
        Dim objGetURL As clsGetURL = New clsGetURL(m_strWindows_Username, m_strWindows_Password, m_strWindows_Domain, m_bolWindowsAuth)
        ' Open robots.txt file and get the text to determine if we have
        ' to run or not for this User-Agent i.e. *


        Dim disallowedstrings As String = ""

        Dim strError As String = ""

        Dim strRobotsText As String = ""

        Dim lines() As String

        Dim foundMatch As Boolean


        ' Grab robots.txt file
        strRobotsText = objGetURL.getPage(m_siteRoot + m_robotFileName, "", "site map crawler", m_site)
        strError = objGetURL.ErrorMessage
        ' A fetch error is only reported; whatever text came back is still parsed.
        If strError <> "" Then
            RaiseEvent DisplayURL("Error : " & m_siteRoot & m_robotFileName & " " & strError, False)
        End If
        If strRobotsText <> "" Then
            ' getPage turns every line break into a space, so the text is cut again before each
            ' field name.
            lines = System.Text.RegularExpressions.Regex.Split(strRobotsText, "(?=\b(?:user-agent|disallow|allow|sitemap|crawl-delay)\s*:)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            For Each s As String In lines

                ' Group detection skips blank lines and any line containing "#".
                If s.Trim <> "" And s.IndexOf("#") = -1 Then
                    ' foundMatch carries across lines: a user-agent line containing "*" opens the
                    ' group, and any other user-agent line closes it.
                    If s.ToLower.IndexOf("user-agent") >= 0 And s.IndexOf("*") >= 0 Then
                        foundMatch = True
                    End If
                    If s.ToLower.IndexOf("user-agent") >= 0 And s.IndexOf("*") = -1 Then
                        foundMatch = False
                    End If

                End If

                ' Inside the group only Disallow lines count: the field name and a trailing comment
                ' are stripped, so "Disallow: /private/ # old" adds "/private/".
                If foundMatch AndAlso s.ToLower.IndexOf("user-agent") = -1 AndAlso System.Text.RegularExpressions.Regex.IsMatch(s, "^\s*disallow\s*:", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Dim matchstring As String = System.Text.RegularExpressions.Regex.Replace(s, "^\s*disallow\s*:|#.*$", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                    If matchstring.Trim <> "" Then
                        disallowedstrings = disallowedstrings + "," + matchstring.Trim()
                    End If


                End If

            Next s
        End If

        ' Each entry was added with a leading comma, so only the first needs removing; "/a" and
        ' "/b" end as "/a,/b".
        If disallowedstrings <> "" Then
            If disallowedstrings.Substring(0, 1) = "," Then
                disallowedstrings = disallowedstrings.Substring(1)
            End If
        End If


        Return disallowedstrings

    End Function


End Class
