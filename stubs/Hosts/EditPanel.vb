' Stand-in for the designer's property panels: the edit panel base that binds a UserControl to one
' property of an activity proxy, and the token text box that holds the activity's tokens.

Imports Laserfiche.ComponentModel
Imports Laserfiche.Custom.Activities.Design
Imports Laserfiche.Workflow.ComponentModel

Namespace Laserfiche

    Public Class ChangedEventArgs(Of T)
        Inherits EventArgs

        Public Sub New(newValue As T)
            Me.NewValue = newValue
        End Sub

        Public ReadOnly Property NewValue As T
    End Class

End Namespace

Namespace Laserfiche.ComponentModel

    Public Class PropertyValueChangedEventArgs
        Inherits ChangedEventArgs(Of Object)

        Public Sub New(newValue As Object)
            MyBase.New(newValue)
        End Sub
    End Class

End Namespace

Namespace Laserfiche.UI.EditPanel

    ''' <summary>The activity proxy a panel edits, and the name of the property it edits.</summary>
    Public Class EditPanelContext
        Public Sub New(instance As Object, propertyName As String)
            Me.Instance = instance
            Me.PropertyName = propertyName
        End Sub

        Public ReadOnly Property Instance As Object
        Public ReadOnly Property PropertyName As String
    End Class

    ''' <summary>
    ''' A panel that edits one property. RefreshValue reads the property into Value; a new Value
    ''' calls OnValueChanged, whose base writes it into the property.
    ''' </summary>
    Public Class EditPanelControlBase
        Inherits UserControl

        Private _context As EditPanelContext
        Private _value As Object

        Public Property Context As EditPanelContext
            Get
                Return _context
            End Get
            Set(value As EditPanelContext)
                _context = value
                OnContextChanged()
            End Set
        End Property

        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                _value = value
                OnValueChanged(New PropertyValueChangedEventArgs(value))
            End Set
        End Property

        Public Overridable Property [ReadOnly] As Boolean

        Protected Overridable Sub OnContextChanged()
        End Sub

        Protected Overridable Sub OnValueChanged(e As PropertyValueChangedEventArgs)
            If _context IsNot Nothing Then
                CType(_context.Instance, CustomSingleEntryActivityProxy).SetProperty(_context.PropertyName, _value)
            End If
        End Sub

        Public Overridable Sub RefreshContext()
        End Sub

        Public Overridable Sub RefreshValue()
            Value = CType(_context.Instance, CustomSingleEntryActivityProxy).GetProperty(_context.PropertyName)
        End Sub

        Public Overridable Sub EditProperty()
        End Sub

        Public Overridable Sub EditValue()
        End Sub

        Public Overridable Sub NotifyPanelShown()
        End Sub

        Public Overridable Sub Save()
        End Sub
    End Class

End Namespace

Namespace Laserfiche.UI.FlowPanel

    <Flags>
    Public Enum AutoResize
        None = 0
    End Enum

End Namespace

Namespace Laserfiche.Workflow.UI

    Public Class TokenTextBox
        Inherits TextBox

        Public Sub ReparseTokens()
        End Sub
    End Class

    ''' <summary>
    ''' A text box that holds the activity's tokens. Value is its text and ValueChanged fires on
    ''' every edit; the designer-set properties below only hold their values.
    ''' </summary>
    Public Class TokenTextboxWithMenu
        Inherits UserControl

        Public Event ValueChanged As EventHandler(Of ChangedEventArgs(Of String))

        Public Sub New()
            Controls.Add(TextBox)
            AddHandler TextBox.TextChanged, AddressOf TextBox_TextChanged
        End Sub

        Public ReadOnly Property TextBox As New TokenTextBox With {.Dock = DockStyle.Fill}
        Public ReadOnly Property Tokens As New List(Of Token)

        Public Property Value As String
            Get
                Return TextBox.Text
            End Get
            Set(value As String)
                TextBox.Text = value
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return TextBox.ReadOnly
            End Get
            Set(value As Boolean)
                TextBox.ReadOnly = value
            End Set
        End Property

        Public Sub ClearProxyTokens()
            Tokens.Clear()
        End Sub

        Public Sub SetProxyTokens(proxy As IActivityProxyEx)
            Tokens.AddRange(New TokenService().RetrieveTokenDataFromContextActivity(proxy).GetAllTokens())
        End Sub

        Private Sub TextBox_TextChanged(sender As Object, e As EventArgs)
            RaiseEvent ValueChanged(Me, New ChangedEventArgs(Of String)(TextBox.Text))
        End Sub

        Public Property ArrangeByTabOrder As Boolean
        Public Property CacheTokensForTextBox As Boolean
        Public Property IsValidationWarning As Boolean
        Public Property LoadChildrentActivityTokens As Boolean
        Public Property NoTokensAvailableMessage As String
        Public Property ResizeControlsToFitHorizontally As Laserfiche.UI.FlowPanel.AutoResize
        Public Property ShowTokenEditorText As String
        Public Property SupportsGoToDefinition As Boolean
        Public Property SupportsTokenEditor As Boolean
        Public Property TokenMenuModifier As Object
        Public Property ValidationError As String
        Public Property ValidationErrors As Object
    End Class

End Namespace
