Option Explicit On 

Imports System.Windows.Forms
Imports System.Drawing

Public Class frmListView_test
    Private Sub frmListView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CreateMyListView1()
    End Sub

    Private Sub CreateMyListView1()
        lstView.View = View.Details
        lstView.GridLines = True

        lstView.Columns.Add("State", 100, HorizontalAlignment.Center)
        lstView.Columns.Add("Details", 544, HorizontalAlignment.Left)

        ' Both lists load the same two bitmaps, so image index 0 and 1 mean the same picture in
        ' small and large views. Image.FromFile throws if a file is missing, which stops the form
        ' from loading.
        Dim myImageList1, myImageList2 As ImageList
        myImageList1 = New ImageList
        myImageList2 = New ImageList
        myImageList1.Images.Add(Image.FromFile("C:\temp\greentick.bmp"))
        myImageList1.Images.Add(Image.FromFile("C:\temp\redx.bmp"))
        myImageList2.Images.Add(Image.FromFile("C:\temp\greentick.bmp"))
        myImageList2.Images.Add(Image.FromFile("C:\temp\redx.bmp"))
        lstView.LargeImageList = myImageList2
        lstView.SmallImageList = myImageList1

        Dim oListItem As ListViewItem
        ' Only two columns exist, so the item text shows under State, "sub item 1" under Details,
        ' and "sub item 2" is not shown.
        oListItem = lstView.Items.Add(" Item 1", 0)
        oListItem.SubItems.Add("sub item 1")
        oListItem.SubItems.Add("sub item 2")
        oListItem = lstView.Items.Add(" Item 2", 1)
        oListItem.SubItems.Add("sub item 1")
        oListItem.SubItems.Add("sub item 2")
        oListItem = lstView.Items.Add(" Item 3", 0)
        oListItem.SubItems.Add("sub item 1")
        oListItem.SubItems.Add("sub item 2")
        oListItem = lstView.Items.Add(" Item 4", 0)
        oListItem.SubItems.Add("sub item 1")
        oListItem.SubItems.Add("sub item 2")
        ' The list always holds four items here, so this scrolls to index 3.
        lstView.EnsureVisible(lstView.Items.Count - 1)

    End Sub

    ''' <summary>
    ''' Builds a separate ListView and adds it to the form; nothing here touches lstView.
    ''' </summary>
    Private Sub CreateMyListView()
        ' Create and initialize a ListView.
        Dim listView1 As New ListView()
        listView1.Bounds = New Rectangle(New Point(10, 10), New Size(300, 200))

        ' Set the view to show details.
        listView1.View = View.Details
        ' Allow the user to edit item text.
        listView1.LabelEdit = True
        ' Allow the user to rearrange columns.
        listView1.AllowColumnReorder = True
        ' Display check boxes.
        listView1.CheckBoxes = True
        ' Select the item and subitems when selection is made.
        listView1.FullRowSelect = True
        ' Display grid lines.
        listView1.GridLines = True
        ' Sort the items in the list in ascending order.
        listView1.Sorting = System.Windows.Forms.SortOrder.Ascending

        ' Create three items and three sets of subitems for each item.
        Dim item1 As New ListViewItem("item1", 0)
        ' Place a check mark next to the item.
        item1.Checked = True
        item1.SubItems.Add("1")
        item1.SubItems.Add("2")
        item1.SubItems.Add("3")
        Dim item2 As New ListViewItem("item2", 1)
        item2.SubItems.Add("4")
        item2.SubItems.Add("5")
        item2.SubItems.Add("6")
        Dim item3 As New ListViewItem("item3", 0)
        ' Place a check mark next to the item.
        item3.Checked = True
        item3.SubItems.Add("7")
        item3.SubItems.Add("8")
        item3.SubItems.Add("9")

        ' Create columns for the items and subitems.
        listView1.Columns.Add("Item Column", -2, HorizontalAlignment.Left)
        ' A width of -2 sizes each column to fit its header text.
        listView1.Columns.Add("Column 2", -2, HorizontalAlignment.Left)
        listView1.Columns.Add("Column 3", -2, HorizontalAlignment.Left)
        listView1.Columns.Add("Column 4", -2, HorizontalAlignment.Center)

        'Add the items to the ListView.
        listView1.Items.AddRange(New ListViewItem() {item1, item2, item3})

        ' Create two ImageList objects.
        Dim imageListSmall As New ImageList()
        ' Item image indexes were set before these lists existed; they are looked up when drawn,
        ' so the order images are added decides each picture.
        Dim imageListLarge As New ImageList()

        imageListSmall.Images.Add(Image.FromFile("C:\temp\greentick.bmp"))
        imageListSmall.Images.Add(Image.FromFile("C:\temp\redx.bmp"))
        imageListLarge.Images.Add(Image.FromFile("C:\temp\greentick.bmp"))
        imageListLarge.Images.Add(Image.FromFile("C:\temp\redx.bmp"))


        ' Assign the ImageList objects to the ListView.
        listView1.LargeImageList = imageListLarge
        listView1.SmallImageList = imageListSmall

        ' Add the ListView to the control collection.
        Me.Controls.Add(listView1)
        ' With ascending sorting, the last index is the item that sorts last, here item3.
        listView1.EnsureVisible(listView1.Items.Count - 1)
    End Sub

    Private Sub list1()

    End Sub


End Class
