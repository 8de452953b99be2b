''' <summary>
''' Base for the font and colour dialogs. Callers set siteid and columnName, then subclasses pass
''' the chosen value to UpdateDb.
''' </summary>
Public Class frmChangeFormat

    ' update event
    Public Event UpdateFormat()

    Protected m_intSite_id As Integer
    Protected m_columnName As String

#Region "Properties"

    Public WriteOnly Property columnName() As String
        Set(ByVal value As String)
            Me.m_columnName = value
        End Set
    End Property

    ' site id property
    Public WriteOnly Property siteid() As Integer
        Set(ByVal value As Integer)
            Me.m_intSite_id = value
        End Set
    End Property

#End Region

#Region "DB_update"
    Protected Sub UpdateDb(ByVal value As String)
        value = Replace(value, "'", "''")
        Dim intRows As Integer
        ' columnName goes in unquoted and must name a tbldefinesite column; only value has its
        ' quotes doubled.
        Dim strSQL As String = " UPDATE tbldefinesite SET " & _
                            Me.m_columnName & " = '" & value & "' WHERE recid = " & Me.m_intSite_id
        Dim strError As String
        intRows = dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage
        ' UpdateFormat is raised afterwards whether or not the update failed.
        If strError <> "" Then
            MessageBox.Show(strError, "Error in update")
        End If

        ' the sql is executed so  s site can now be displayed incorporating the current size
        RaiseEvent UpdateFormat()

    End Sub
#End Region

End Class
