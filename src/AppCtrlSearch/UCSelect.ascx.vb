Imports System.Web.UI.WebControls

Namespace Global.AppCtrlSearch

    ''' <summary>Picks fields: moves them between the offered list and the chosen list.</summary>
    Public Class UCSelect
        Inherits System.Web.UI.UserControl

        ''' <summary>
        ''' LBUnSelect holds the offered fields and LBSelect the chosen ones; each move removes an
        ''' item from one list before adding it to the other, so an item sits in only one of them.
        ''' </summary>
        Protected WithEvents LBTitle As Label
        Protected WithEvents LBUnSelect As ListBox
        Protected WithEvents LBSelect As ListBox
        Protected WithEvents BtnAdd As Button
        Protected WithEvents BtnDel As Button

        Public WriteOnly Property SetLBTitle() As String
            Set(ByVal value As String)
                LBTitle.Text = value
            End Set
        End Property

        ''' <summary>Offers the fields of a DataTable or DataView by seaFieldName; nothing is chosen yet.</summary>
        Public Sub SetUnSelectDataSource(ByVal parSource As Object)
            ' The chosen list is cleared before the offered list is rebound so that no field ends
            ' up in both. Call this before setting SelectFieldVal, which can only move fields that
            ' are already offered.
            LBSelect.Items.Clear()
            LBUnSelect.DataSource = parSource
            LBUnSelect.DataBind()
        End Sub

        ''' <summary>The chosen fields as a comma list; setting it moves the named fields from offered to chosen.</summary>
        Public Property SelectFieldVal() As String
            Get
                Dim strR As String = ""
                For Each li As ListItem In LBSelect.Items
                    ' Values are joined in list order, so chosen 預算單位 then 金額 give "預算單位,金額"; an
                    ' empty list gives "".
                    strR &= IIf(strR = "", "", ",") & li.Value
                Next
                Return strR
            End Get
            Set(ByVal value As String)
                ' Appending "" turns Nothing into "", which matches no item. Names are trimmed, so
                ' "預算單位, 金額" works. Names that are not offered are skipped without error, and so
                ' is a repeated name, because the first match has already left LBUnSelect.
                For Each strField As String In Split(value & "", ",")
                    Dim li As ListItem = LBUnSelect.Items.FindByValue(Trim(strField))
                    If li IsNot Nothing Then
                        LBUnSelect.Items.Remove(li)
                        LBSelect.Items.Add(li)
                    End If
                Next
            End Set
        End Property

        ''' <summary>1 makes the control read-only.</summary>
        Public WriteOnly Property UCReadFlag() As Integer
            Set(ByVal value As Integer)
                For Each ctl As WebControl In New WebControl() {LBUnSelect, LBSelect, BtnAdd, BtnDel}
                    ' Only 1 disables the lists and buttons; any other value enables all four
                    ' again.
                    ctl.Enabled = (value <> 1)
                Next
            End Set
        End Property

        Private Sub MoveItems(ByVal parFrom As ListBox, ByVal parTo As ListBox)
            ' Read-only is enforced here as well, so a postback that still names BtnAdd or BtnDel
            ' moves nothing.
            If Not parFrom.Enabled Then Return
            ' The items are copied first because they are removed from parFrom inside the loop.
            ' Selected is cleared so that the item arrives unselected in the target list.
            For Each li As ListItem In New ArrayList(parFrom.Items)
                If li.Selected Then
                    li.Selected = False
                    parFrom.Items.Remove(li)
                    parTo.Items.Add(li)
                End If
            Next
        End Sub

        Private Sub BtnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnAdd.Click
            MoveItems(LBUnSelect, LBSelect)
        End Sub

        Private Sub BtnDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDel.Click
            MoveItems(LBSelect, LBUnSelect)
        End Sub
    End Class

End Namespace
