Imports System.Threading

''' <summary>
''' Runs doTask on a thread of its own. The thread is a foreground thread, so a crawl started
''' from the command line keeps the process alive until it ends.
''' </summary>
Public MustInherit Class clsCrawlerWrapperBase

    Private m_objThread As Thread

    Public Sub New()
    End Sub

    Protected MustOverride Sub doTask()

    Public Sub start()
        ' The crawler follows links by recursion, one level a page in a chain of new pages, so
        ' the thread gets a stack far larger than the default.
        m_objThread = New Thread(AddressOf doTask, 256 * 1024 * 1024)
        m_objThread.IsBackground = False
        m_objThread.Start()
    End Sub

    ''' <summary>
    ''' Ends a running crawl; doTask checks no flag, so the thread is aborted.
    ''' </summary>
    Public Sub [Stop]()
        If Not IsCompleted Then
            m_objThread.Abort()
        End If
    End Sub

    Public ReadOnly Property IsCompleted() As Boolean
        Get
            Return m_objThread Is Nothing OrElse Not m_objThread.IsAlive
        End Get
    End Property

End Class
