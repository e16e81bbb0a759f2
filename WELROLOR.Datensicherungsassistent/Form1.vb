' Builds a registry browser: on load the tree gets one root node per registry hive, holding that
' hive's first-level subkeys, each tagged with a path string. Clicking a node that has no children
' yet loads the key named by its tag, adds its subkeys as child nodes and lists its values in the
' list view. All registry access goes through clsRegistry, which is loaded by hive or by path and
' then read through Name, Subkeys, getpath, Values and Value.
Imports WELROLOR.Registry

Public Class Form1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Registrykey As clsRegistry
        Dim Node As TreeNode, parentnode As TreeNode
        Dim Subkey As String

        ' One instance serves all five hives, and each LoadKey call replaces what Name, Subkeys
        ' and getpath return, so each hive's loop must run before the next LoadKey.
        Registrykey = New clsRegistry
        Registrykey.LoadKey(clsRegistry.Registry.HKEY_CLASSES_ROOT, "\")
        parentnode = tvRegistry.Nodes.Add(Registrykey.Name)
        For Each Subkey In Registrykey.Subkeys
            Node = New TreeNode(Subkey)
            ' The tag is the path later passed to the one-argument LoadKey; here getpath and the
            ' subkey name are joined without inserting a separator.
            Node.Tag = Registrykey.getpath + Subkey
            parentnode.Nodes.Add(Node)
        Next
        Registrykey.LoadKey(clsRegistry.Registry.HKEY_CURRENT_USER, "\")
        parentnode = tvRegistry.Nodes.Add(Registrykey.Name)
        For Each Subkey In Registrykey.Subkeys
            Node = New TreeNode(Subkey)
            Node.Tag = Registrykey.getpath + Subkey
            parentnode.Nodes.Add(Node)

        Next
        Registrykey.LoadKey(clsRegistry.Registry.HKEY_LOCAL_MACHINE, "\")
        parentnode = tvRegistry.Nodes.Add(Registrykey.Name)
        For Each Subkey In Registrykey.Subkeys
            Node = New TreeNode(Subkey)
            Node.Tag = Registrykey.getpath + Subkey
            parentnode.Nodes.Add(Node)
        Next
        Registrykey.LoadKey(clsRegistry.Registry.HKEY_USERS, "\")
        parentnode = tvRegistry.Nodes.Add(Registrykey.Name)
        For Each Subkey In Registrykey.Subkeys
            Node = New TreeNode(Subkey)
            Node.Tag = Registrykey.getpath + Subkey
            parentnode.Nodes.Add(Node)
        Next
        Registrykey.LoadKey(clsRegistry.Registry.HKEY_CURRENT_CONFIG, "\")
        parentnode = tvRegistry.Nodes.Add(Registrykey.Name)
        For Each Subkey In Registrykey.Subkeys
            Node = New TreeNode(Subkey)
            Node.Tag = Registrykey.getpath + Subkey
            parentnode.Nodes.Add(Node)
        Next
    End Sub
    Private Sub tvRegistry_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvRegistry.MouseUp
        ' HitTest finds the node under the pointer, and only nodes without children are loaded, so
        ' a node with subkeys is filled once; a key with no subkeys stays childless and is
        ' reloaded on every click.
        If tvRegistry.HitTest(e.X, e.Y).Node IsNot Nothing Then
            If tvRegistry.HitTest(e.X, e.Y).Node.Nodes.Count = 0 Then
                LoadKey(tvRegistry.HitTest(e.X, e.Y).Node)
            End If

        End If
    End Sub
    Private Sub LoadKey(ByVal Node As TreeNode)
        If Node Is Nothing Then Exit Sub
        Dim Registrykey As clsRegistry
        Registrykey = New clsRegistry

        ' Hive root nodes carry no tag, so clicking one does nothing here.
        If Node.Tag IsNot Nothing Then
            If Not Node.Tag = "" Then
                ' The node is filled only when LoadKey reports success; on failure the tree and
                ' list view stay as they were.
                If Registrykey.LoadKey(Node.Tag) Then
                    Call FillNode(Node, Registrykey)
                End If
            End If
        End If
    End Sub
    Private Sub FillNode(ByVal node As TreeNode, ByVal registrykey As clsRegistry)
        If node Is Nothing Then Exit Sub
        If registrykey Is Nothing Then Exit Sub
        Dim Subkey As String
        Dim Newnode As TreeNode
        For Each Subkey In registrykey.Subkeys
            Newnode = New TreeNode(Subkey)
            ' The node text is already set, so only the tag gets the separator: getpath
            ' "HKEY_CURRENT_USER\Software" with subkey "Classes" gives
            ' "HKEY_CURRENT_USER\Software\Classes".
            If Not registrykey.getpath.EndsWith("\") Then
                Subkey = "\" + Subkey
            End If
            Newnode.Tag = registrykey.getpath + Subkey
            node.Nodes.Add(Newnode)
        Next

        Call FillListView(node, registrykey)
    End Sub

    Private Sub FillListView(ByVal node As TreeNode, ByVal registrykey As clsRegistry)
        ' The list view is cleared before the checks, so an early exit leaves it empty.
        lstView.Items.Clear()
        lstView.Groups.Clear()
        lstView.Columns.Clear()
        If node Is Nothing Then Exit Sub
        If node Is Nothing Then Exit Sub
        If registrykey Is Nothing Then Exit Sub

        ' A single group named after the node holds every value of the key.
        Dim Group As New ListViewGroup(node.Text, HorizontalAlignment.Left)

        Group.Header = node.Text
        Group.Name = node.Text

        lstView.Groups.Add(Group)
        lstView.View = View.List
        lstView.Columns.Add("Schlüssel", 100, HorizontalAlignment.Left)
        lstView.Columns.Add("Value", 100, HorizontalAlignment.Left)
        Dim ItemValue As String
        Dim Listitem As ListViewItem

        For Each ItemValue In registrykey.Values
            Listitem = New ListViewItem(ItemValue)
            Listitem.SubItems.Add("Schlüssel")
            Listitem.SubItems.Add("Value")
            Listitem.Tag = registrykey.Name
            ' The text is replaced with the value name, a space and its data, while the two
            ' subitems keep the fixed labels added above.
            Listitem.Text = ItemValue & " " & registrykey.Value(ItemValue)
            Listitem.Group = Group
            lstView.Items.Add(Listitem)
        Next
    End Sub

    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeendenToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keys load only on MouseUp, so selecting a node with the keyboard loads nothing.
    ''' </summary>
    Private Sub tvRegistry_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvRegistry.AfterSelect
    End Sub
End Class
