' Designer for the collapsible splitter that removes IsCollapsed, BorderStyle and Size from the
' properties shown at design time.
Namespace UI
Class CollapsibleSplitterDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner

    Protected Overrides Sub PreFilterProperties(ByVal properties As System.Collections.IDictionary)
        MyBase.PreFilterProperties(properties)
        properties.Remove("IsCollapsed")
        properties.Remove("BorderStyle")
        properties.Remove("Size")
    End Sub
End Class
End Namespace
