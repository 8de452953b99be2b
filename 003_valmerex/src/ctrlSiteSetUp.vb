Imports document2Text
Imports dotnetpdfbox
Imports dotNetConvert
Imports org.pdfbox



Imports System.Runtime.InteropServices
Imports System.Web
Imports System.Web.UI

Partial Public Class ctrlSiteSetUp
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents wraps each control field in a property so that Handles clauses can attach to it.
    ''' Assigning a new control to one of these fields moves its handlers to the new instance and
    ''' detaches them from the old one. Friend makes the controls reachable from any code in the
    ''' same assembly, not only from this control.
    ''' </summary>
    Friend WithEvents TabWeb As System.Windows.Forms.TabPage
    Friend WithEvents TabCrawl As System.Windows.Forms.TabPage
    Friend WithEvents TabFTP As System.Windows.Forms.TabPage
    Friend WithEvents TabSchedule As System.Windows.Forms.TabPage
    Friend WithEvents Results As System.Windows.Forms.TabControl
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtSiteName As System.Windows.Forms.TextBox
    Friend WithEvents chkXMLActive As System.Windows.Forms.CheckBox
    Friend WithEvents txtExcludeDirectories As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtRootPage As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label

#Region "Class Level Declarations"

    'raise an event when the close button is clicked, main form will handle this. 
    'This specific event name is not in the generated code so I have to add it
    Public Event CloseSiteSetUp As CloseSiteSetUpEventHandler
    ''' <summary>
    ''' Like CloseSiteSetUp, this is raised for the hosting form to handle. Handlers must match the
    ''' signature of the declared delegate type. RaiseEvent does nothing when no handler is
    ''' attached, so the control still works when hosted without subscribers.
    ''' </summary>
    Public Event EnableClicked As EnableClickedEventHandler
    Public Event CrawlOnce As CrawlOnceEventHandler

    ''' <summary>
    ''' Starts as Nothing. Any code that reads rows from it must run after it has been assigned, or
    ''' it will throw a NullReferenceException.
    ''' </summary>
    Private m_sites As DataTable

    ''' <summary>
    ''' Starts as Nothing rather than an empty string. Code that builds a connection from it needs a
    ''' value assigned first.
    ''' </summary>
    Private m_strConnect As String
    Private m_strError As String

#End Region
#Region "Designer"

    ' fStyleSheet
    ' ===========
    ' This form is destroyed when the user control closes, but because it is used asynchronously
    ' the consequence is that it can be inaccessible and cause the program to crash.   Therefore
    ' we declare it WithEvents, so that it is wrapped in a property, and create an instance of it
    ' as the user control is created.
    Private WithEvents fStyleSheet As New frmStyleSheet

#End Region

    ''' <summary>
    ''' Field initializers run after the implicit base constructor call and before the rest of this
    ''' body. That means fStyleSheet already exists when InitializeComponent runs.
    ''' InitializeComponent creates and lays out every control declared above, so no control field
    ''' may be touched before this call returns.
    ''' </summary>
    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only when Dispose was called from code. On the finalizer path it is
        ' False, and other managed objects may already be finalized, so they must not be touched.
        If disposing Then
            ' components is only created when the designer adds non-control components, such as
            ' timers or tooltips, so it can be Nothing here.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Always called, whatever the value of disposing. The base UserControl disposes its child
        ' controls and releases the window handle, so skipping this would leak the controls on
        ' every tab page.
        MyBase.Dispose(disposing)
    End Sub

End Class
