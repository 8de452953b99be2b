' Stands in for the commercial licensing library that frmMain uses (EncryptedLicenseProvider,
' EncryptedLicense, LicenseInstallForm, EvaluationMonitor). No licence is ever valid here, so the
' program always runs on its evaluation.
Imports System.Globalization
Imports System.IO

Public Class EncryptedLicense
End Class

Public Class EncryptedLicenseProvider
    ' No installed licence is ever accepted.
    Public Function GetLicense(ByVal licenseParameters As String, ByVal licenseFile As String) As EncryptedLicense
        Return Nothing
    End Function
End Class

Public Class LicenseInstallForm
    ' No licence can be entered, so no window is shown.
    Public Function ShowDialog(ByVal productName As String, ByVal website As String, ByVal licenseFile As String) As EncryptedLicense
        Return Nothing
    End Function
End Class

''' <summary>
''' Keeps the date of first use in ApplicationData\EvaluationMonitor\[key].txt (one line,
''' yyyy-MM-dd), written on first use. The first day is day 1.
''' </summary>
Public Class EvaluationMonitor
    Private m_intDays As Integer
    Private m_blnInvalid As Boolean

    Public Sub New(ByVal key As String)
        Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "EvaluationMonitor")
        Dim record As String = Path.Combine(folder, key & ".txt")
        Dim firstUse As Date
        Try
            If Not File.Exists(record) Then
                Directory.CreateDirectory(folder)
                File.WriteAllText(record, Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture))
            End If
            m_blnInvalid = Not Date.TryParseExact(File.ReadAllText(record).Trim(), "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, firstUse) _
                OrElse firstUse > Date.Today
        Catch ex As Exception
            m_blnInvalid = True
        End Try
        If Not m_blnInvalid Then m_intDays = (Date.Today - firstUse).Days + 1
    End Sub

    Public ReadOnly Property DaysInUse() As Integer
        Get
            Return m_intDays
        End Get
    End Property

    ' True when the record can't be read or its date lies in the future.
    Public ReadOnly Property Invalid() As Boolean
        Get
            Return m_blnInvalid
        End Get
    End Property
End Class
