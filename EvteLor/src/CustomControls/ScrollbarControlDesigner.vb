' Limits which resize handles the designer shows for a component, based on the component's
' AutoSize property. When AutoSize is true, only the top and bottom edges can be dragged; when it
' is false, all four edges can be. A component with no AutoSize property keeps the base designer's
' rules.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

Namespace CustomControls
    Class ScrollbarControlDesigner
        Inherits ControlDesigner
        Public Overrides ReadOnly Property SelectionRules As SelectionRules
            Get
                ' Retrieve the System.Windows.Forms.SelectionRules 
                Dim icRules As SelectionRules = MyBase.SelectionRules

                ' When AutoSize is exposed at design-time for a Form, it is
                ' safe to cast Me.Component.
                Dim icAutoSize As PropertyDescriptor = TypeDescriptor.GetProperties(Me.Component)("AutoSize")

                ' Adjust the selection rules.
                If icAutoSize IsNot Nothing Then
                    ' The property value is read through its descriptor and converted with CBool
                    ' before the branch below.
                    Dim icAutoSizeValue As Boolean = CBool(icAutoSize.GetValue(Me.Component))
                    If icAutoSizeValue = True Then
                        ' With AutoSize on, the left and right handles are left out, so the width
                        ' can't be changed by dragging; the control can still be moved and resized
                        ' vertically.
                        icRules = SelectionRules.Moveable Or SelectionRules.Visible Or
                                  SelectionRules.TopSizeable Or SelectionRules.BottomSizeable
                    Else
                        icRules = SelectionRules.Moveable Or SelectionRules.Visible Or
                                  SelectionRules.TopSizeable Or SelectionRules.BottomSizeable Or
                                  SelectionRules.LeftSizeable Or SelectionRules.RightSizeable
                    End If
                End If
                Return icRules
            End Get
        End Property
    End Class
End Namespace
