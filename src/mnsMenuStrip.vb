' Builds a menu strip of up to three levels from numeric menu ids and reports clicks through one
' event. The first digit of an id picks the top-level item, and the second digit picks the
' second-level item beneath it. Each item created with a name other than "-" stores its id in Tag
' and is wired to subSelectMenu, which raises evtMenuSelect with that Tag as text. subSetEnable
' walks the same digit scheme, so it only finds items whose ids were laid out by these rules.
Option Explicit On


Public Class mnsMenuStrip
    Inherits System.Windows.Forms.MenuStrip
    ''' <summary>メニュー選択イベント</summary>
    Public Event evtMenuSelect(sender As Object, strMenuId As String, btnkind As clsEnum.e_tool_kind)


    ''' <summary>
    ''' メニュー選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub subSelectMenu(sender As Object, e As EventArgs)
        'イベント
        RaiseEvent evtMenuSelect(sender, CStr(sender.Tag), clsEnum.e_tool_kind.menu)
    End Sub
    ''' <summary>
    ''' メニューの追加
    ''' </summary>
    ''' <param name="intMenuId">メニューid</param>
    ''' <param name="strMenuNm">メニュー名</param>
    ''' <remarks>ex.1件目 11</remarks>
    '''          ''' <remarks>ex.2件目 15</remarks>
    '''          ''' <remarks>ex.2件目下位 16</remarks>
    Public Sub subAddMenuEx(intMenuId As Integer, strMenuNm As String)
        ' Ends up as the item that gets the id and the click handler; for a separator it points at
        ' the separator's owner instead, and the final block leaves it alone then.
        Dim mnsParentItem As ToolStripMenuItem = Nothing


        Dim blnFirstFlg As Boolean = False
        Dim blnSecondFlg As Boolean = False

        Dim i As Integer
        Dim intSecondCNt As Integer
        ' Matches top-level items on the first digit of Tag and id, so every top-level item needs
        ' a Tag; the Exit For below makes the first match win.
        For i = 0 To Me.Items.Count - 1
            If Me.Items(i).Tag.ToString.Substring(0, 1) = intMenuId.ToString.Substring(0, 1) Then
                blnFirstFlg = True

                Dim mnsPa As New ToolStripMenuItem
                mnsPa = CType(Me.Items(i), ToolStripMenuItem)

                For intSecondCNt = 0 To mnsPa.DropDownItems.Count - 1
                    If mnsPa.DropDownItems(intSecondCNt).Tag <> Nothing Then
                        ' Compares second digits, so once a group has tagged children the id needs
                        ' at least two digits or Substring throws; untagged separators are skipped
                        ' by the check above.
                        If mnsPa.DropDownItems(intSecondCNt).Tag.ToString.Substring(1, 1) = intMenuId.ToString.Substring(1, 1) Then
                            blnSecondFlg = True
                            ' Leaving here keeps intSecondCNt at the matching index, which the
                            ' Else branch below reuses.
                            Exit For
                        End If
                    End If
                Next

                ' Example: with 11 at the top and 15 beneath it, adding 16 finds no second digit
                ' "6" and becomes another child of 11, while adding 151 matches 15 on "5" and goes
                ' under it.
                If blnSecondFlg = False Then ''２階層目(該当メニューなし)
                    If strMenuNm <> "-" Then
                        mnsParentItem = CType(mnsPa.DropDownItems.Add(strMenuNm), ToolStripMenuItem)
                    Else
                        Dim cld1 As New System.Windows.Forms.ToolStripSeparator
                        mnsPa.DropDownItems.Add(cld1)
                        mnsParentItem = mnsPa
                    End If
                Else '２階層目下位がある場合
                    Dim mnsS As New ToolStripMenuItem
                    mnsS = CType(mnsPa.DropDownItems(intSecondCNt), ToolStripMenuItem)
                    If strMenuNm <> "-" Then
                        mnsParentItem = CType(mnsS.DropDownItems.Add(strMenuNm), ToolStripMenuItem)
                    Else
                        Dim cld2 As New System.Windows.Forms.ToolStripSeparator
                        ' This separator is tagged because subSetEnable reads every third-level
                        ' Tag through CDbl without a null check.
                        cld2.Tag = intMenuId
                        mnsS.DropDownItems.Add(cld2)
                        mnsParentItem = mnsS
                    End If

                End If
                Exit For

            End If
        Next

        ' No top-level item shares the first digit, so the id starts a new top-level item.
        If blnFirstFlg = False Then
            mnsParentItem = CType(Me.Items.Add(strMenuNm), ToolStripMenuItem)
        End If


        ' Separators get neither Tag nor handler here.
        If strMenuNm <> "-" Then
            mnsParentItem.Tag = intMenuId
            AddHandler mnsParentItem.Click, AddressOf subSelectMenu 'クリックイベント追加
        End If
    End Sub
    ''' <summary>
    ''' メニューの追加
    ''' </summary>
    ''' <param name="prm_intMenuId">メニューid</param>
    ''' <param name="prm_strMenuNm">メニュー名</param>
    ''' <param name="prm_ParMenuKbn ">親、子、孫区分（列挙対)</param>
    ''' <remarks>ex.1件目 11</remarks>
    '''          ''' <remarks>ex.2件目 15</remarks>
    '''          ''' <remarks>ex.2件目下位 16</remarks>
    Public Sub subAddMenu(prm_intMenuId As Integer, prm_strMenuNm As String, Optional prm_ParMenuKbn As clsEnum.e_menu_kbn = clsEnum.e_menu_kbn.par)
        Dim mnsParentItem As ToolStripMenuItem = Nothing
        Dim mnsParItem As New ToolStripMenuItem
        ' A negative kind adds the item hidden at the top level instead of under a parent.
        If CInt(prm_ParMenuKbn) < 0 Then
            'コンテキストメニューの場合
            mnsParentItem = CType(Me.Items.Add(prm_strMenuNm), ToolStripMenuItem)
            mnsParentItem.Visible = False
        Else
            ' A non-negative kind is the index of the parent in Me.Items, so that parent must
            ' already exist and be a ToolStripMenuItem; adding a child shows a parent that was
            ' added hidden.
            mnsParItem = CType(Me.Items(prm_ParMenuKbn), ToolStripMenuItem)
            If mnsParItem.Visible = False Then
                '親が非表示なら表示
                mnsParItem.Visible = True
            End If
            If prm_strMenuNm <> "-" Then
                mnsParentItem = CType(mnsParItem.DropDownItems.Add(prm_strMenuNm), ToolStripMenuItem)
            Else
                Dim cld1 As New System.Windows.Forms.ToolStripSeparator
                mnsParItem.DropDownItems.Add(cld1)
                mnsParentItem = mnsParItem
            End If
        End If

        If prm_strMenuNm <> "-" Then
            mnsParentItem.Tag = prm_intMenuId
            AddHandler mnsParentItem.Click, AddressOf subSelectMenu 'クリックイベント追加
        End If


    End Sub
    ''' <summary>
    ''' メニューの使用可否設定し
    ''' </summary>
    ''' <param name="intMenuId"></param>
    ''' <param name="blnEnable"></param>
    ''' <remarks></remarks>
    Public Sub subSetEnable(intMenuId As Integer, blnEnable As Boolean)
        Dim i As Integer
        Dim intSecondCNt As Integer
        ' Every top-level item sharing the first digit is checked because the loop has no Exit
        ' For, and each top-level Tag must be set.
        For i = 0 To Me.Items.Count - 1
            If Me.Items(i).Tag.ToString.Substring(0, 1) = intMenuId.ToString.Substring(0, 1) Then
                ' A full-number match ends the search at this level; otherwise the id is looked
                ' for one and two levels down.
                If CDbl(Me.Items(i).Tag.ToString) = intMenuId Then
                    Me.Items(i).Enabled = blnEnable
                Else
                    Dim mnsPa As New ToolStripMenuItem
                    mnsPa = CType(Me.Items(i), ToolStripMenuItem)

                    For intSecondCNt = 0 To mnsPa.DropDownItems.Count - 1
                        ' Second-level candidates must carry a Tag and share the id's second
                        ' digit.
                        If Not (IsNothing(mnsPa.DropDownItems(intSecondCNt).Tag)) AndAlso mnsPa.DropDownItems(intSecondCNt).Tag.ToString.Substring(1, 1) = intMenuId.ToString.Substring(1, 1) Then
                            If CDbl(mnsPa.DropDownItems(intSecondCNt).Tag.ToString) = intMenuId Then
                                mnsPa.DropDownItems(intSecondCNt).Enabled = blnEnable
                            Else

                                Dim mnsch As New ToolStripMenuItem
                                mnsch = CType(mnsPa.DropDownItems(intSecondCNt), ToolStripMenuItem)
                                '次の階層へ
                                Dim k As Integer
                                ' The third level matches only the full id. Example: for 151, top
                                ' item 11 and child 15 match on digits but not in full, so 151 is
                                ' found here.
                                For k = 0 To mnsch.DropDownItems.Count - 1
                                    If CDbl(mnsch.DropDownItems(k).Tag.ToString) = intMenuId Then
                                        mnsch.DropDownItems(k).Enabled = blnEnable
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            End If
        Next
    End Sub
End Class
