''' <summary>
''' Turns clicks in this site-management control into events for its host: New raises CreateSite,
''' Delete raises DeleteSite and a double-click on the site list raises SiteList. Both named events
''' pass the first-column text of a selected row, and the host handles the site.
''' </summary>
Public Class ctrlSiteManager

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Event DeleteSite(ByVal sitename As String)
    Public Event SiteList(ByVal sitename As String)
    Public Event CreateSite()

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        RaiseEvent CreateSite()
    End Sub

    Private Sub lstSites_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSites.Click

    End Sub
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        ' Only when registered is True must the user answer Yes before DeleteSite is raised;
        ' otherwise it is raised at once.
        If registered = True Then
            If MessageBox.Show(Me, "Are you sure?", "Delete", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                Dim li As ListViewItem
                Dim col As Windows.Forms.ListView.SelectedListViewItemCollection = lstSites.SelectedItems
                Dim sitename As String = ""
                ' The loop keeps the last selected row's text; with nothing selected, sitename
                ' stays empty and the event still fires with an empty string.
                For Each li In col
                    sitename = li.SubItems(0).Text()
                Next
                RaiseEvent DeleteSite(sitename)
            End If
        Else
            Dim li As ListViewItem
            Dim col As Windows.Forms.ListView.SelectedListViewItemCollection = lstSites.SelectedItems
            Dim sitename As String = ""
            For Each li In col
                sitename = li.SubItems(0).Text()
            Next
            RaiseEvent DeleteSite(sitename)
        End If
    End Sub

    Private Sub lstSites_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSites.DoubleClick

        Dim li As ListViewItem
        Dim col As Windows.Forms.ListView.SelectedListViewItemCollection = lstSites.SelectedItems()
        Dim sitename As String = ""
        ' Same rule as Delete: the last selected row wins, and an empty selection raises SiteList
        ' with an empty name.
        For Each li In col
            sitename = li.SubItems(0).Text
        Next
        RaiseEvent SiteList(sitename)
    End Sub

End Class
