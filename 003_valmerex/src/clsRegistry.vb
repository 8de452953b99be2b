Imports Microsoft.Win32
Imports System.Runtime.InteropServices


Public Class clsRegistry

    Private Const subKey As String = _
        "SOFTWARE\MIRALIN\VALMEREX"

    Sub New()

    End Sub

    ''' <summary>
    ''' Writes Now as the install date on first use, then reports expiry once more than 30 days have
    ''' passed since the stored date. A date stored on day 0 gives True only after 30 full days.
    ''' </summary>
    Public Function hasExpired() As Boolean
        Dim alloweddays As Integer = 30
        ' Purpose to check if a certain period has elapsed from
        ' the installation date
        Dim expirydate As Date


        '------------------------------------
        ' Check the installation date and update the registry

        ' Open the registry and check that the start date has been set.

        ' Regvalue returns the date

        regValue = Now
        expirydate = regValue


        ' Add 30 days to the expiry date
        With expirydate
            ' The date compared is the stored install date read back, not the value just assigned,
            ' because the setter writes only when nothing is stored yet.
            If Date.Now > .AddDays(alloweddays) Then
                Return True
            Else
                Return False
            End If
        End With

    End Function

    ''' <summary>
    ''' Returns the days elapsed since the install date, for example 12.5 twelve and a half days
    ''' after it.
    ''' </summary>
    Public Function daysLeft() As Double
        Dim tspDiff As TimeSpan
        tspDiff = Date.Now.Subtract(regValue)
        Dim value As Double = tspDiff.TotalDays

        Return value

    End Function


    Public Property regValue() As Date
        Get
            ' Open install date and substract from current date

            Dim keyCurrentUser As RegistryKey

            ' Only works if running with admin rights
            keyCurrentUser = Registry.LocalMachine.OpenSubKey(subKey, False)

            ' OpenSubKey returns Nothing when the key is absent, so this throws unless the key
            ' exists. The default string is the sentinel the setter compares against.
            Dim installdate As Date = keyCurrentUser.GetValue("INSTALL", "#1/1/2000 1:00:00 PM#")

            Return installdate
         End Get


        Set(ByVal Value As Date)

            ' Write a date to the registry

            Dim keyCurrentUser As RegistryKey

            ' Writes only when the key opens and INSTALL still holds the sentinel. Every exception
            ' is discarded, so a failed write leaves the stored date unchanged.
            Try
                keyCurrentUser = Registry.LocalMachine.OpenSubKey(subKey, False)

                Dim regreadvalue As String = keyCurrentUser.GetValue("INSTALL", "#1/1/2000 1:00:00 PM#")

                If regreadvalue = "#1/1/2000 1:00:00 PM#" Then
                    ' Set
                    ' Only works if running with admin rights
                    keyCurrentUser = Registry.LocalMachine.OpenSubKey("SOFTWARE", True)

                    keyCurrentUser.CreateSubKey("MIRALIN")
                    keyCurrentUser.Close()

                    keyCurrentUser = Registry.LocalMachine.OpenSubKey("SOFTWARE\MIRALIN", True)

                    keyCurrentUser.CreateSubKey("VALMEREX")
                    keyCurrentUser.Close()

                    keyCurrentUser = Registry.LocalMachine.OpenSubKey("SOFTWARE\MIRALIN\VALMEREX", True)

                    ' A Date is stored as its string form and read back by implicit conversion, so
                    ' reading depends on the same culture date format.
                    keyCurrentUser.SetValue("INSTALL", Value)

                End If

            Catch ex As Exception
                Dim errormessage As String = ex.Message
            End Try

        End Set

    End Property


End Class
