' A RichTextBox that cannot be edited, tabbed into or focused. The constructor sets the base
' control read-only and not selectable, and the shadowed ReadOnly and TabStop properties always
' report True and False and ignore writes. WndProc passes any focus the box receives straight on
' to another control.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing

Namespace ListViewEmbeddedControls
    Public Class ReadOnlyRichTextBox
        Inherits RichTextBox
        Protected _font As Font = New Font("Arial", 10.0!)

        Private Const WM_SETFOCUS As Integer = &H7

        Public Sub New()
            MyBase.ReadOnly = True
            MyBase.TabStop = False
            SetStyle(ControlStyles.Selectable, False)
        End Sub

        Public Overrides Property Font As Font
            Get
                Return _font
            End Get
            Set(ByVal value As Font)
                _font = value
            End Set
        End Property

        <Browsable(False)>
        Public Shadows Property [ReadOnly] As Boolean
            Get
                Return True
            End Get
            Set(value As Boolean)
            End Set
        End Property

        <Browsable(False)>
        Public Shadows Property TabStop As Boolean
            Get
                Return False
            End Get
            Set(value As Boolean)
            End Set
        End Property

        ''' <summary>
        ''' In Win32, WParam of WM_SETFOCUS holds the handle of the window that just lost focus.
        ''' That control is selected again, so focus goes back where it came from. The message never
        ''' reaches the base class, so the box never takes focus itself.
        ''' </summary>
        Protected Overrides Sub WndProc(ByRef m As Message)
            If m.Msg = WM_SETFOCUS Then
                Dim w As IntPtr = m.WParam
                Dim nextControl As Control = Control.FromHandle(w)
                If nextControl IsNot Nothing Then
                    nextControl.Select()
                End If
            Else
                MyBase.WndProc(m)
            End If
        End Sub
    End Class
End Namespace
