Namespace ElnetoShared
    ' Outlook folder picking and sender addresses; the Outlook and Redemption objects are taken late-bound.
    Public Class CExtendedMAPIProperties

        ' Shows the mailbox's folder tree (checkboxes when multiple), the collection's folders preselected.
        ' On OK the collection holds the chosen folders as CFolder and True is returned.
        Public Function PickOutlookFolders(ByVal outlookApp As Object, ByVal multiple As Boolean, ByRef folders As Collection, ByVal prompt As String) As Boolean
            ' When the caller passes Nothing, its variable is replaced by a new empty Collection,
            ' so it is not Nothing afterwards, even if the dialog is cancelled.
            If folders Is Nothing Then folders = New Collection
            Dim chosen As New HashSet(Of String)
            ' Each item is read late-bound through EntryId, so items must expose that property, as
            ' CFolder does; an EntryId that repeats is kept once by the HashSet.
            For Each f In folders
                chosen.Add(CStr(f.EntryId))
            Next
            Using frm As New Form
                Dim tree As New TreeView With {.Dock = DockStyle.Fill, .CheckBoxes = multiple, .HideSelection = False}
                Dim lbl As New Label With {.Dock = DockStyle.Top, .Height = 40, .Text = prompt}
                Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
                Dim cmdCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
                Dim cmdOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
                ' With RightToLeft flow, the first control added (Cancel) sits at the right edge
                ' and OK sits to its left.
                buttons.Controls.AddRange(New Control() {cmdCancel, cmdOK})
                ' WinForms docks controls from the end of the collection back to the start, so the
                ' tree at index 0 is laid out last and fills the space left by the label and the
                ' button strip.
                frm.Controls.AddRange(New Control() {tree, lbl, buttons})
                frm.Text = "Outlook Folders"
                frm.Size = New Size(360, 420)
                frm.StartPosition = FormStartPosition.CenterScreen
                ' Enter triggers OK and Esc triggers Cancel; both buttons close the modal form
                ' through their DialogResult.
                frm.AcceptButton = cmdOK
                frm.CancelButton = cmdCancel
                ' Each top-level folder of the MAPI namespace is a store root, and AddFolderNode
                ' walks its whole hierarchy.
                For Each store In outlookApp.GetNamespace("MAPI").Folders
                    AddFolderNode(tree.Nodes, store, chosen, tree)
                Next
                ' Expanding everything makes preselected nested folders visible without manual
                ' opening.
                tree.ExpandAll()
                ' Read while the form is open: Mono's TreeView forgets its selection once closed.
                Dim picked As New List(Of TreeNode)
                AddHandler frm.FormClosing, Sub()
                                                picked.Clear()
                                                If multiple Then
                                                    AddChecked(tree.Nodes, picked)
                                                ElseIf tree.SelectedNode IsNot Nothing Then
                                                    picked.Add(tree.SelectedNode)
                                                End If
                                            End Sub
                ' Cancel leaves the collection's contents untouched.
                If frm.ShowDialog() <> DialogResult.OK Then Return False
                ' In single mode, OK with no node selected still returns True, with an empty
                ' collection.
                folders.Clear()
                For Each node In picked
                    ' Tag holds the live folder object from AddFolderNode, so Name, EntryID and
                    ' StoreID are read late-bound from Outlook here.
                    folders.Add(New CFolder With {.Name = CStr(node.Tag.Name), .EntryId = CStr(node.Tag.EntryID), .StoreId = CStr(node.Tag.StoreID)})
                Next
            End Using
            Return True
        End Function

        Private Sub AddFolderNode(ByVal nodes As TreeNodeCollection, ByVal folder As Object, ByVal chosen As HashSet(Of String), ByVal tree As TreeView)
            Dim node As TreeNode = nodes.Add(CStr(folder.Name))
            node.Tag = folder
            ' Preselection matches on EntryID: checkbox mode checks every match, while single mode
            ' selects only the first match in depth-first order.
            If chosen.Contains(CStr(folder.EntryID)) Then
                If tree.CheckBoxes Then
                    node.Checked = True
                ElseIf tree.SelectedNode Is Nothing Then
                    tree.SelectedNode = node
                End If
            End If
            For Each child In folder.Folders
                AddFolderNode(node.Nodes, child, chosen, tree)
            Next
        End Sub

        ''' <summary>
        ''' Walks depth-first, listing a parent before its children; checking a parent does not
        ''' check its children.
        ''' </summary>
        Private Sub AddChecked(ByVal nodes As TreeNodeCollection, ByVal picked As List(Of TreeNode))
            For Each node As TreeNode In nodes
                If node.Checked Then picked.Add(node)
                AddChecked(node.Nodes, picked)
            Next
        End Sub

        ' The entry's SMTP address when it has one, else its Address.
        Public Function GetSMTPAddress(ByVal addressEntry As Object) As String
            Dim smtp As String = ""
            ' Any error reading SMTPAddress, such as an entry without that property, is ignored
            ' and the Address fallback is used.
            Try
                smtp = CStr(addressEntry.SMTPAddress)
            Catch
            End Try
            ' A Nothing SMTPAddress becomes "" through CStr and so also falls back to Address.
            If smtp = "" Then smtp = CStr(addressEntry.Address)
            Return smtp
        End Function

        ' The sender's address from a Redemption SafeMailItem, else the wrapped item's SenderEmailAddress.
        Public Function GetSenderEmailAddress(ByRef safeMailItem As Object) As String
            Dim sender As Object = safeMailItem.Sender
            Dim address As String = ""
            If sender IsNot Nothing Then address = GetSMTPAddress(sender)
            ' Reached when there is no Sender or its address came out empty; Item is the wrapped
            ' Outlook item.
            If address = "" Then address = CStr(safeMailItem.Item.SenderEmailAddress)
            Return address
        End Function

    End Class
End Namespace
