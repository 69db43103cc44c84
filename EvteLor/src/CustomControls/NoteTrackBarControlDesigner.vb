' Sets the design-time resize handles for a control. When the component has an AutoSize property
' that is true, it allows only moving and top or bottom resizing. When AutoSize is false, all four
' sides can be dragged, and without the property the base rules stand.
Imports System
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.ComponentModel
Namespace CustomControls
Class NoteTrackBarControlDesigner
    Inherits ControlDesigner

    Public Overrides ReadOnly Property SelectionRules() As System.Windows.Forms.Design.SelectionRules
        Get
            Dim selectionRule As SelectionRules = MyBase.SelectionRules
            Dim propertyDescriptor As PropertyDescriptor = TypeDescriptor.GetProperties(Component)("AutoSize")
            If Not propertyDescriptor Is Nothing Then
                ' The value is cast to Boolean, so AutoSize is expected to be a Boolean property.
                Dim autoSize As Boolean = CType(propertyDescriptor.GetValue(Component), Boolean)
                If autoSize Then
                    selectionRule = SelectionRules.Moveable Or SelectionRules.Visible Or SelectionRules.BottomSizeable Or SelectionRules.TopSizeable

                Else
                    selectionRule = SelectionRules.Moveable Or SelectionRules.Visible Or SelectionRules.BottomSizeable Or SelectionRules.TopSizeable Or SelectionRules.LeftSizeable Or SelectionRules.RightSizeable

                End If
            End If
            Return selectionRule
        End Get
    End Property
End Class
End Namespace
