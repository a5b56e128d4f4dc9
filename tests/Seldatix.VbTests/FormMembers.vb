''' <summary>Reaches into the program's forms as the tests drive them.</summary>
Module FormMembers

    ''' <summary>A designer field of a form or control (Friend WithEvents), by name.</summary>
    Function Member(Of T)(owner As Object, name As String) As T
        Return CType(owner.GetType().GetProperty(name, System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance).GetValue(owner, Nothing), T)
    End Function

    ''' <summary>The first node below these whose text is the one given, searched depth first.</summary>
    Function FindNode(nodes As TreeNodeCollection, text As String) As TreeNode
        For Each node As TreeNode In nodes
            If node.Text = text Then Return node
            Dim found = FindNode(node.Nodes, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

End Module
