Imports PrivavioLibrary

Namespace StartupManagerUI
Partial Friend Class StartupForm
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Builds RunKey &gt; Monitor (CodeInjection, Disabled) and RunKey &gt; Winstart (Shell with
    ''' DNS and BHO, APC-Services with Tasks and LimitRam), one node for each section that
    ''' LoadNodeItems reads. It expects an empty tree, since
    ''' later steps reach nodes by position through treee.Nodes(0). An exception is logged and
    ''' leaves the tree partly built.
    ''' </summary>
    Private Sub PopulateTree(ByRef treee As DevComponents.AdvTree.AdvTree)
        Try
            Dim MyFont As Font = DirectCast(Control.DefaultFont.Clone, Font)
            MyFont = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeName(MyFont, "Microsoft Sans Serif")
            MyFont = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeSize(MyFont, 10)
            MyFont = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeGdiCharSet(MyFont, CByte(PrivavioLang.currFontChar))

            Dim mrn As DevComponents.AdvTree.NodeCollection
            Dim nnNew As DevComponents.AdvTree.Node

            nnNew = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("RunKey", "RunKey"))
            nnNew.ImageIndex = 0

            nnNew.Name = "RunKey"
            treee.Nodes.Add(nnNew)
            mrn = nnNew.Nodes

            Dim streach As DevComponents.AdvTree.Node
            streach = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("Monitor", "Monitor"))
            streach.Name = "Monitor"
            streach.ImageExpandedIndex = 2
            streach.ImageIndex = 1

            mrn.Add(streach)

            Dim nnMew As DevComponents.AdvTree.Node
            nnMew = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("CodeInjection", "CodeInjection"))
            nnMew.Name = "CodeInjection"
            nnMew.ImageExpandedIndex = 3
            nnMew.ImageIndex = 3
            streach.Nodes.Add(nnMew)

            nnMew = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("Disabled", "Disabled"))
            nnMew.Name = "Disabled"
            nnMew.ImageExpandedIndex = 4
            nnMew.ImageIndex = 4
            streach.Nodes.Add(nnMew)

            nnMew = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("Winstart", "Winstart"))
            nnMew.Name = "Winstart"
            nnMew.ImageExpandedIndex = 5
            nnMew.ImageIndex = 5
            ' Nodes(0) is the RunKey node only if the tree had no nodes before this call.
            ' Winstart becomes its second child, after Monitor.
            treee.Nodes(0).Nodes.Add(nnMew)

            mrn = streach.Nodes

            Dim scoped As DevComponents.AdvTree.NodeCollection

            nnMew = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("Shell", "Shell"))
            nnMew.Name = "Shell"
            nnMew.ImageIndex = 3
            ' Nodes(1) is Winstart only because Monitor and Winstart were added in that order.
            ' Reordering them would put Shell under Monitor.
            treee.Nodes(0).Nodes(1).Nodes.Add(nnMew)

            scoped = nnMew.Nodes

            Dim yonchan As DevComponents.AdvTree.Node
            yonchan = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("DNS", "DNS"))
            yonchan.Name = "DNS"
            yonchan.ImageExpandedIndex = 2
            yonchan.ImageIndex = 1
            scoped.Add(yonchan)

            yonchan = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("BHO", "BHO"))
            yonchan.Name = "BHO"
            yonchan.ImageExpandedIndex = 2
            yonchan.ImageIndex = 1
            scoped.Add(yonchan)

            yonchan = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("APC-Services", "APC-Services"))
            yonchan.Name = "APC-Services"
            yonchan.ImageIndex = 4
            treee.Nodes(0).Nodes(1).Nodes.Add(yonchan)

            scoped = yonchan.Nodes

            yonchan = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("Tasks", "Tasks"))
            yonchan.Name = "Tasks"
            yonchan.ImageExpandedIndex = 2
            yonchan.ImageIndex = 1
            scoped.Add(yonchan)

            yonchan = New DevComponents.AdvTree.Node(PrivavioLang.lang.GetValue("LimitRam", "LimitRam"))
            yonchan.Name = "LimitRam"
            yonchan.ImageExpandedIndex = 2
            yonchan.ImageIndex = 1
            scoped.Add(yonchan)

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
