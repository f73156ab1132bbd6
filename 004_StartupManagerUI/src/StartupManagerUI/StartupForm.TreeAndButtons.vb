Imports PrivavioLibrary

Namespace StartupManagerUI
Partial Friend Class StartupForm
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Builds RunKey &gt; Monitor (CodeInjection, Disabled) and RunKey &gt; Winstart (Shell with
    ''' DNS and BHO, APC-Services with Tasks and LimitRam), one node for each section that
    ''' LoadNodeItems reads. It expects an empty tree, since
    ''' later steps reach nodes by position through tree.Nodes(0). An exception is logged and
    ''' leaves the tree partly built.
    ''' </summary>
    Private Sub PopulateTree(ByRef tree As DevComponents.AdvTree.AdvTree)
        Try
            Dim MyFont As Font = DirectCast(Control.DefaultFont.Clone, Font)
            MyFont = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeName(MyFont, "Microsoft Sans Serif")
            MyFont = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeSize(MyFont, 10)
            MyFont = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeGdiCharSet(MyFont, CByte(PrivavioLang.currFontChar))

            Dim nodes As DevComponents.AdvTree.NodeCollection
            Dim runKeyNode As DevComponents.AdvTree.Node

            runKeyNode = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("RunKey", "RunKey"))
            runKeyNode.ImageIndex = 0

            runKeyNode.Name = "RunKey"
            tree.Nodes.Add(runKeyNode)
            nodes = runKeyNode.Nodes

            Dim monitorNode As DevComponents.AdvTree.Node
            monitorNode = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("Monitor", "Monitor"))
            monitorNode.Name = "Monitor"
            monitorNode.ImageExpandedIndex = 2
            monitorNode.ImageIndex = 1

            nodes.Add(monitorNode)

            Dim node As DevComponents.AdvTree.Node
            node = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("CodeInjection", "CodeInjection"))
            node.Name = "CodeInjection"
            node.ImageExpandedIndex = 3
            node.ImageIndex = 3
            monitorNode.Nodes.Add(node)

            node = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("Disabled", "Disabled"))
            node.Name = "Disabled"
            node.ImageExpandedIndex = 4
            node.ImageIndex = 4
            monitorNode.Nodes.Add(node)

            node = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("Winstart", "Winstart"))
            node.Name = "Winstart"
            node.ImageExpandedIndex = 5
            node.ImageIndex = 5
            ' Nodes(0) is the RunKey node only if the tree had no nodes before this call.
            ' Winstart becomes its second child, after Monitor.
            tree.Nodes(0).Nodes.Add(node)

            nodes = monitorNode.Nodes

            Dim childNodes As DevComponents.AdvTree.NodeCollection

            node = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("Shell", "Shell"))
            node.Name = "Shell"
            node.ImageIndex = 3
            ' Nodes(1) is Winstart only because Monitor and Winstart were added in that order.
            ' Reordering them would put Shell under Monitor.
            tree.Nodes(0).Nodes(1).Nodes.Add(node)

            childNodes = node.Nodes

            Dim childNode As DevComponents.AdvTree.Node
            childNode = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("DNS", "DNS"))
            childNode.Name = "DNS"
            childNode.ImageExpandedIndex = 2
            childNode.ImageIndex = 1
            childNodes.Add(childNode)

            childNode = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("BHO", "BHO"))
            childNode.Name = "BHO"
            childNode.ImageExpandedIndex = 2
            childNode.ImageIndex = 1
            childNodes.Add(childNode)

            childNode = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("APC-Services", "APC-Services"))
            childNode.Name = "APC-Services"
            childNode.ImageIndex = 4
            tree.Nodes(0).Nodes(1).Nodes.Add(childNode)

            childNodes = childNode.Nodes

            childNode = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("Tasks", "Tasks"))
            childNode.Name = "Tasks"
            childNode.ImageExpandedIndex = 2
            childNode.ImageIndex = 1
            childNodes.Add(childNode)

            childNode = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("LimitRam", "LimitRam"))
            childNode.Name = "LimitRam"
            childNode.ImageExpandedIndex = 2
            childNode.ImageIndex = 1
            childNodes.Add(childNode)

        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every tmrCheck tick rather than on selection events. buttonCopy.Enabled (on for any
    ''' selection) and buttonStartApp.Enabled (on for one) also record the last state applied, so
    ''' buttons are only rewritten when that state changes.
    ''' </summary>
    Private Sub UpdateButtonStates(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrCheck.Tick
        Try
            'enable/disable certain buttons depending on select/no select
            If ListItems.SelectedItems.Count <= 0 Then
                ' Clears only when the buttons are still on, also after a multi-selection that
                ' already turned Start off. Add, Refresh and Exit are left as they are.
                If buttonCopy.Enabled = True Then
                    buttonDelete.Enabled = False
                    buttonEdit.Enabled = False
                    buttonStartApp.Enabled = False
                    buttonCopy.Enabled = False
                End If
            Else
                ' Skipped only when exactly one item is selected and Start is already on. The
                ' Count > 1 test forces a rewrite for a multi-selection, which turns Edit and
                ' Start off. Going from several items back to one then finds Start off and turns
                ' it on again.
                If buttonStartApp.Enabled = False OrElse ListItems.SelectedItems.Count > 1 Then
                    buttonDelete.Enabled = True
                    buttonCopy.Enabled = True
                    ' Edit and Start act on a single entry, while Delete and Copy accept several.
                    If ListItems.SelectedItems.Count = 1 Then
                        buttonEdit.Enabled = True
                        buttonStartApp.Enabled = True
                    Else
                        buttonEdit.Enabled = False
                        buttonStartApp.Enabled = False
                    End If
                End If
            End If

            'enable the save button if changes are made
            If ReloadPending = True Then
                ' Save is only switched on here, never off.
                buttonSave.Enabled = True
            End If

        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try
    End Sub

    Private Sub ApplyLocalizedText()
        Try
            buttonStartApp.Text = PrivavioLang.lang.GetValue("buttonStartApp", "Start Application")
            buttonAdd.Text = PrivavioLang.lang.GetValue("buttonAdd", "Add")
            buttonEdit.Text = PrivavioLang.lang.GetValue("buttonEdit", "Edit")
            buttonDelete.Text = PrivavioLang.lang.GetValue("buttonDelete", "Delete")
            buttonSave.Text = PrivavioLang.lang.GetValue("buttonSave", "Save")
            buttonRefresh.Text = PrivavioLang.lang.GetValue("buttonRefresh", "Refresh")
            buttonExit.Text = PrivavioLang.lang.GetValue("buttonExit", "Exit")
            buttonCopy.Text = PrivavioLang.lang.GetValue("buttonCopy", "Copy")

            buttonCopyAll.Text = PrivavioLang.lang.GetValue("buttonCopyAll", "All")
            ' Copy captions reuse the column header text so they read like the columns. This needs
            ' at least four columns, and it takes the headers as they are at call time, so headers
            ' changed later are not picked up. A missing column throws, the exception is logged,
            ' and the context-menu captions below stay unset.
            buttonCopyDescription.Text = ListItems.Columns.Item(0).Text
            buttonCopyName.Text = ListItems.Columns.Item(1).Text
            buttonCopyPublisher.Text = ListItems.Columns.Item(2).Text
            buttonCopyTarget.Text = ListItems.Columns.Item(3).Text

            ' Context-menu items use the same keys and defaults as the toolbar buttons, so both
            ' show the same text.
            buttonConStartApp.Text = PrivavioLang.lang.GetValue("buttonStartApp", "Start Application")
            buttonConAdd.Text = PrivavioLang.lang.GetValue("buttonAdd", "Add")
            buttonConEdit.Text = PrivavioLang.lang.GetValue("buttonEdit", "Edit")
            buttonConDelete.Text = PrivavioLang.lang.GetValue("buttonDelete", "Delete")
            buttonConSave.Text = PrivavioLang.lang.GetValue("buttonSave", "Save")
            buttonConRefresh.Text = PrivavioLang.lang.GetValue("buttonRefresh", "Refresh")
            buttonConCopy.Text = PrivavioLang.lang.GetValue("buttonCopy", "Copy")

            buttonConCopyAll.Text = PrivavioLang.lang.GetValue("buttonCopyAll", "All")
            buttonConCopyDescription.Text = ListItems.Columns.Item(0).Text
            buttonConCopyName.Text = ListItems.Columns.Item(1).Text
            buttonConCopyPublisher.Text = ListItems.Columns.Item(2).Text
            buttonConCopyTarget.Text = ListItems.Columns.Item(3).Text

        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try
    End Sub

End Class
End Namespace
