''' <summary>
''' Reports whether the internet can be reached by fetching a fixed web address, unless the
''' pg_checkforinternet app setting is "false", in which case it always reports True. The request is
''' given dblPeriod milliseconds, which is 20 seconds as set in the constructor. Any exception
''' reports False, and so does a response that took at least that long.
''' </summary>
Public Class clsInternetState

    Private dblPeriod As Double

    Public Sub New()
        dblPeriod = 20000
    End Sub

    Public ReadOnly Property state() As Boolean
        Get

            If System.Configuration.ConfigurationManager.AppSettings("pg_checkforinternet") = "false" Then
                Return True
            Else

                Dim myWebRequest As System.Net.WebRequest
                Dim myWebResonse As System.Net.WebResponse
                Dim ts As TimeSpan
                Dim dtStart As Date
                Dim strError As String

                Dim URL As New System.Uri("http://www.google.com/")

                myWebRequest = System.Net.WebRequest.Create(URL) 'create the request

                Try
                    dtStart = Date.Now
                    myWebRequest.Timeout = dblPeriod
                    myWebResonse = myWebRequest.GetResponse ' make the web request
                    myWebResonse.Close()
                    myWebRequest = Nothing
                    ts = Date.Now.Subtract(dtStart)
                    ' A reply at or beyond the limit also counts as offline: with 20000 ms, an
                    ' elapsed time of 20.0 seconds or more returns False.
                    If ts.TotalSeconds >= dblPeriod / 1000 Then
                        Return False
                    End If
                    Return True
                Catch ex As Exception
                    strError = ex.Message
                    myWebRequest = Nothing
                    Return False
                End Try

            End If

        End Get
    End Property
End Class
