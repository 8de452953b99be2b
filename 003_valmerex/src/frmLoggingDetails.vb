Option Explicit On 

Imports System.Data.SqlClient

Public Class frmLoggingDetails

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private m_loggings As DataTable
    Private m_strConnect As String

    ''' <summary>
    ''' RefreshData has to run before the index is set, because the setter reads LoggingCount to
    ''' enable the buttons and build the position label.
    ''' </summary>
    Private Sub frmLoggingDetails_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_strConnect = databaseConnection
        RefreshData()
        LoggingIndex = 0
    End Sub

    Public Sub RefreshData()
        Dim strErrorMessage As String

        Dim dtLoggings As DataTable
        Dim strSQL As String

        strSQL = " SELECT recid, logtext, logtype, logwhen " & _
       "FROM tbllogtext " & _
       "ORDER BY logwhen desc "

        ' On error Loggings is not assigned, so the previous table and its bindings stay in place.
        dtLoggings = dbHelper.DataTable(strSQL)
        strErrorMessage = dbHelper.errorMessage
        If strErrorMessage = "" Then
            Loggings = dtLoggings
        Else
            MsgBox(strErrorMessage)
        End If

    End Sub

    Public Property Loggings() As DataTable
        Get
            Loggings = m_loggings
        End Get

        Set(ByVal Value As DataTable)
            ' Every assignment rebinds the three text boxes to the new table.
            m_loggings = Value
            UpdateBindings()
        End Set
    End Property

    ' this Sub will setup the bindings between the controls and the datasource
    ' or clear them, if the DataSource is Nothing
    Protected Sub UpdateBindings()
        ' The bindings are cleared first because adding a second binding to the same Text property
        ' throws.
        lblLogType.DataBindings.Clear()
        lblLogText.DataBindings.Clear()
        lblLogWhen.DataBindings.Clear()
        If Not m_loggings Is Nothing Then
            lblLogType.DataBindings.Add("Text", m_loggings, "logtype")
            lblLogText.DataBindings.Add("Text", m_loggings, "logtext")
            lblLogWhen.DataBindings.Add("Text", m_loggings, "logwhen")
        End If
    End Sub

    'Allow exit
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
        Exit Sub
    End Sub

    Private Sub ButtonFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFirst.Click
        LoggingIndex = 0
    End Sub

    Private Sub ButtonPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPrevious.Click
        LoggingIndex = LoggingIndex - 1
    End Sub

    Private Sub ButtonNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNext.Click
        LoggingIndex = LoggingIndex + 1
    End Sub

    Private Sub Buttonlast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Buttonlast.Click
        LoggingIndex = LoggingCount - 1
    End Sub

    ''' <summary>
    ''' This is the zero-based position of the shown row. The getter returns 0 when no table is set,
    ''' since the Get falls through without a Return.
    ''' </summary>
    Public Property LoggingIndex() As Integer
        Get
            If Not LoggingBindingContext Is Nothing Then
                Return LoggingBindingContext.Position
            End If
        End Get

        Set(ByVal Value As Integer)

            ' i need to check if the data source is set to avoid problems; with no table or no
            ' rows there is no position to show
            If m_loggings Is Nothing OrElse LoggingCount = 0 Then
                ButtonFirst.Enabled = False
                ButtonPrevious.Enabled = False
                ButtonNext.Enabled = False
                Buttonlast.Enabled = False
                lblPosition.Text = ""
                Exit Property
            End If

            ' and now the code to disable the Previous and First Position button
            Dim bEnablePrev As Boolean
            bEnablePrev = False
            ' First and Previous are enabled only above row 0, and Next and Last only below the
            ' last row. This keeps the button handlers within 0 to LoggingCount - 1. With no rows
            ' the count is 0, so all four end up disabled.
            If Value > 0 Then
                bEnablePrev = True
            End If
            Dim bEnableNext As Boolean
            bEnableNext = False
            If Value < LoggingCount - 1 Then
                bEnableNext = True
            End If

            ButtonFirst.Enabled = bEnablePrev
            ButtonPrevious.Enabled = bEnablePrev
            ButtonNext.Enabled = bEnableNext
            Buttonlast.Enabled = bEnableNext
            ' and finally, change the binding manager's position and update the label
            Dim bm As CurrencyManager = LoggingBindingContext
            ' The position is assigned only when it differs, so setting the current index again
            ' does not move the manager.
            If Not bm Is Nothing AndAlso bm.Position <> Value Then
                bm.Position = Value
            End If
            ' The label is one-based. With 25 rows, Value 0 shows "1 of 25", and Last sets Value
            ' 24, showing "25 of 25".
            lblPosition.Text = String.Format("{0} of {1}", Value + 1, LoggingCount)
        End Set
    End Property

    ' this read-only property returns the bindingcontext of the datasource
    Protected ReadOnly Property LoggingBindingContext() As CurrencyManager
        Get
            If Not m_loggings Is Nothing Then
                ' This returns the manager for m_loggings, the one the three text boxes bound to
                ' that table use, so changing its Position changes the row they show.
                Return CType(Me.BindingContext(m_loggings), CurrencyManager)
            End If
            Return Nothing
        End Get
    End Property

    ' this read-only property returns the number of Loggings in the DataSource
    Public ReadOnly Property LoggingCount() As Integer
        Get
            If Not m_loggings Is Nothing Then
                Return m_loggings.Rows.Count
            End If
            Return 0
        End Get
    End Property

End Class
