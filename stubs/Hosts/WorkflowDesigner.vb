' Stand-in for the workflow designer's SDK: the activity proxy base, the workflow that holds the
' proxies and the tokens they can use, the attributes a proxy carries, property serialization and
' publishing to the run-time activity. The example program and the tests play the designer with it.

Imports System.Collections.ObjectModel
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.Serialization
Imports Laserfiche.Custom.Activities
Imports Laserfiche.Custom.Activities.Design
Imports Laserfiche.Workflow.ComponentModel

Namespace Laserfiche.Workflow.ComponentModel

    Public Interface IActivityProxyEx
        ReadOnly Property Workflow As IWorkflow
    End Interface

    Public Interface ICompositeActivityProxyEx
        Inherits IActivityProxyEx
    End Interface

    Public Interface IWorkflow
        Event ActivityPropertyChanged As EventHandler(Of PropertyChangedEventArgs)
        ReadOnly Property Tokens As List(Of Token)
        Sub RaiseActivityPropertyChanged(e As PropertyChangedEventArgs)
        Sub RefreshValidation()
    End Interface

    Public Interface IWorkflowNotifyTarget
        Sub OnActivityAdded(workflow As IWorkflow, activity As IActivityProxyEx)
        Sub OnActivityMoved(workflow As IWorkflow, activity As IActivityProxyEx, previousParent As ICompositeActivityProxyEx, previousIndex As Integer)
        Sub OnActivityRemoved(workflow As IWorkflow, activity As IActivityProxyEx, previousParent As ICompositeActivityProxyEx, previousIndex As Integer)
        Sub OnActivityCopied(workflow As IWorkflow, source As IActivityProxyEx, copy As IActivityProxyEx)
        Sub OnActivityUpdated(workflow As IWorkflow, activity As IActivityProxyEx, reason As String)
    End Interface

    Public Interface IWorkflowProxyPublisher
        Sub AssignToProperty(proxy As Object, propertyName As String, value As Object)
    End Interface

    Public Interface IValidationErrorCollection
        Sub AddError(message As String)
    End Interface

    Public Class ValidationErrorCollection
        Inherits List(Of String)
        Implements IValidationErrorCollection

        Public Sub AddError(message As String) Implements IValidationErrorCollection.AddError
            Add(message)
        End Sub
    End Class

    Public Class PropertyChangedEventArgs
        Inherits EventArgs

        Public Sub New(propertyName As String)
            Me.PropertyName = propertyName
        End Sub

        Public ReadOnly Property PropertyName As String
    End Class

    Public Class Token
        Public Sub New(fullName As String)
            Me.FullName = fullName
        End Sub

        Public ReadOnly Property FullName As String
    End Class

    ''' <summary>
    ''' The designer's workflow: its activities in order, the tokens they can use and the validation
    ''' errors of each. Adding, moving, removing and updating an activity notify every activity that
    ''' implements IWorkflowNotifyTarget.
    ''' </summary>
    Public Class Workflow
        Implements IWorkflow

        Public Event ActivityPropertyChanged As EventHandler(Of PropertyChangedEventArgs) Implements IWorkflow.ActivityPropertyChanged

        Public ReadOnly Property Tokens As New List(Of Token) Implements IWorkflow.Tokens
        Public ReadOnly Property Activities As New List(Of CustomSingleEntryActivityProxy)
        Public ReadOnly Property ValidationErrors As New Dictionary(Of CustomSingleEntryActivityProxy, ValidationErrorCollection)

        Public Sub AddActivity(activity As CustomSingleEntryActivityProxy)
            Activities.Add(activity)
            activity.Initialize(Me)
            Notify(Sub(target) target.OnActivityAdded(Me, activity))
        End Sub

        Public Sub MoveActivity(activity As CustomSingleEntryActivityProxy, newIndex As Integer)
            Dim previousIndex As Integer = Activities.IndexOf(activity)
            Activities.RemoveAt(previousIndex)
            Activities.Insert(newIndex, activity)
            Notify(Sub(target) target.OnActivityMoved(Me, activity, Nothing, previousIndex))
        End Sub

        Public Sub RemoveActivity(activity As CustomSingleEntryActivityProxy)
            Dim previousIndex As Integer = Activities.IndexOf(activity)
            Activities.RemoveAt(previousIndex)
            activity.Uninitialize(Me)
            Notify(Sub(target) target.OnActivityRemoved(Me, activity, Nothing, previousIndex))
        End Sub

        Public Sub UpdateActivity(activity As CustomSingleEntryActivityProxy, reason As String)
            Notify(Sub(target) target.OnActivityUpdated(Me, activity, reason))
        End Sub

        Public Sub RefreshValidation() Implements IWorkflow.RefreshValidation
            ValidationErrors.Clear()
            For Each activity As CustomSingleEntryActivityProxy In Activities
                ValidationErrors(activity) = activity.Validate()
            Next
        End Sub

        Public Sub RaiseActivityPropertyChanged(e As PropertyChangedEventArgs) Implements IWorkflow.RaiseActivityPropertyChanged
            RaiseEvent ActivityPropertyChanged(Me, e)
        End Sub

        Private Sub Notify(action As Action(Of IWorkflowNotifyTarget))
            For Each target As IWorkflowNotifyTarget In Activities.OfType(Of IWorkflowNotifyTarget)().ToList()
                action(target)
            Next
        End Sub
    End Class

    ''' <summary>Creates the run-time activity that a proxy's ActivityType names, and fills it.</summary>
    Public Class WorkflowProxyPublisher
        Implements IWorkflowProxyPublisher

        Public Property Activity As Object

        Public Function Publish(proxy As CustomSingleEntryActivityProxy) As Object
            Dim activityType As ActivityTypeAttribute = CType(Attribute.GetCustomAttribute(proxy.GetType(), GetType(ActivityTypeAttribute)), ActivityTypeAttribute)
            Activity = Activator.CreateInstance(activityType.ActivityType)
            proxy.Publish(Me)
            Return Activity
        End Function

        Public Sub AssignToProperty(proxy As Object, propertyName As String, value As Object) Implements IWorkflowProxyPublisher.AssignToProperty
            Activity.GetType().GetProperty(propertyName).SetValue(Activity, value)
        End Sub
    End Class

End Namespace

Namespace Laserfiche.Custom.Activities.Design

    <AttributeUsage(AttributeTargets.Class)>
    Public Class ActivityTypeAttribute
        Inherits Attribute

        Public Sub New(activityType As Type)
            Me.ActivityType = activityType
        End Sub

        Public ReadOnly Property ActivityType As Type
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class DynamicActivityImageAttribute
        Inherits Attribute

        Public Sub New(resourceName As String, isEmbedded As Boolean)
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class ActivityKeywordsAttribute
        Inherits Attribute

        Public Sub New(keywords As String())
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Property)>
    Public Class SortIndexAttribute
        Inherits Attribute

        Public Sub New(index As Integer)
            Me.Index = index
        End Sub

        Public ReadOnly Property Index As Integer
    End Class

    <AttributeUsage(AttributeTargets.Property)>
    Public Class CustomEditControlAttribute
        Inherits Attribute

        Public Sub New(controlType As Type)
            Me.ControlType = controlType
        End Sub

        Public ReadOnly Property ControlType As Type
    End Class

    <AttributeUsage(AttributeTargets.Property)>
    Public Class AllowBindingAttribute
        Inherits Attribute

        Public Sub New(allow As Boolean)
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Property)>
    Public Class UseDefaultEntrySelectionEditControlAttribute
        Inherits Attribute
    End Class

    Public Class TokenData
        Private ReadOnly _tokens As List(Of Token)

        Public Sub New(tokens As List(Of Token))
            _tokens = tokens
        End Sub

        Public Function GetAllTokens() As List(Of Token)
            Return New List(Of Token)(_tokens)
        End Function
    End Class

    ''' <summary>
    ''' The base of a single-entry activity's proxy. It holds EntryInformation itself, tells its
    ''' workflow of every property change, and gives the designer its public side: Validate,
    ''' RenameToken, WriteXml and ReadXml.
    ''' </summary>
    Public MustInherit Class CustomSingleEntryActivityProxy
        Implements IActivityProxyEx

        Private Const EntryInformationPropertyName As String = "EntryInformation"
        Private _entryInformation As EntryInformation82

        ''' <summary>Raised when the proxy refreshes its summary.</summary>
        Public Event SummaryRefreshed As EventHandler

        Public ReadOnly Property Workflow As IWorkflow Implements IActivityProxyEx.Workflow

        Public Overridable Property EntryInformation As EntryInformation82
            Get
                Return _entryInformation
            End Get
            Set(value As EntryInformation82)
                _entryInformation = value
                OnPropertyChanged(EntryInformationPropertyName, Nothing, value)
            End Set
        End Property

        Public Overridable Sub Initialize(workflow As IWorkflow)
            _Workflow = workflow
        End Sub

        Public Overridable Sub Uninitialize(workflow As IWorkflow)
            _Workflow = Nothing
        End Sub

        Protected Sub OnPropertyChanged(propertyName As String, oldValue As Object, newValue As Object)
            If Workflow IsNot Nothing Then
                Workflow.RaiseActivityPropertyChanged(New PropertyChangedEventArgs(propertyName))
            End If
        End Sub

        ''' <summary>Tells the workflow that a property changed inside its value.</summary>
        Protected Sub NotifyPropertyRefresh(propertyName As String, validate As Boolean, refreshPanel As Boolean, markDirty As Boolean)
            OnPropertyChanged(propertyName, Nothing, Nothing)
        End Sub

        Protected Sub RefreshActivitySummary()
            RaiseEvent SummaryRefreshed(Me, EventArgs.Empty)
        End Sub

        Protected Function GetTokenService() As TokenService
            Return New TokenService()
        End Function

        ''' <summary>Rewrites %(oldName) to %(newName); True when the text held it.</summary>
        Protected Function TryUpdateNameOfTokens(text As String, oldName As String, newName As String, part As String, data As Object, ByRef newText As String) As Boolean
            newText = text.Replace("%(" & oldName & ")", "%(" & newName & ")")
            Return newText <> text
        End Function

        Public Sub RenameToken(oldName As String, newName As String)
            OnTokenRenamed(oldName, newName, Me, Nothing, Nothing)
        End Sub

        Protected Overridable Sub OnTokenRenamed(oldName As String, newName As String, source As Object, part As String, data As Object)
        End Sub

        Public Function Validate() As ValidationErrorCollection
            Dim errors As New ValidationErrorCollection()
            For Each propertyName As String In GetPropertyNames()
                ValidateProperty(propertyName, errors)
            Next
            Return errors
        End Function

        Protected Overridable Sub ValidateProperty(propertyName As String, collection As IValidationErrorCollection)
        End Sub

        Public Overridable Function GetPropertyNames() As ReadOnlyCollection(Of String)
            Return New List(Of String) From {EntryInformationPropertyName}.AsReadOnly()
        End Function

        Public Overridable Function GetProperty(propertyName As String) As Object
            If propertyName = EntryInformationPropertyName Then Return EntryInformation
            Throw New ArgumentException("Unknown property " & propertyName)
        End Function

        Public Overridable Function SetProperty(propertyName As String, value As Object) As Boolean
            If propertyName <> EntryInformationPropertyName Then Return False
            EntryInformation = CType(value, EntryInformation82)
            Return True
        End Function

        Public Overridable Sub Publish(publisher As IWorkflowProxyPublisher)
            publisher.AssignToProperty(Me, EntryInformationPropertyName, EntryInformation)
        End Sub

        Protected Overridable Sub ReadProperties(reader As XmlReader)
            EntryInformation = PropertySerializer.Deserialize(Of EntryInformation82)(reader, EntryInformationPropertyName)
        End Sub

        Protected Overridable Sub WriteProperties(writer As XmlWriter)
            PropertySerializer.Serialize(EntryInformation, writer, EntryInformationPropertyName)
        End Sub

        ''' <summary>Saves the proxy as one Activity element.</summary>
        Public Sub WriteXml(writer As XmlWriter)
            writer.WriteStartElement("Activity")
            WriteProperties(writer)
            writer.WriteEndElement()
        End Sub

        Public Sub ReadXml(reader As XmlReader)
            reader.ReadStartElement("Activity")
            ReadProperties(reader)
            reader.ReadEndElement()
        End Sub
    End Class

    ''' <summary>Gives an activity the tokens of the workflow that holds it.</summary>
    Public Class TokenService
        Public Function RetrieveTokenDataFromContextActivity(activity As IActivityProxyEx) As TokenData
            Return New TokenData(If(activity.Workflow Is Nothing, New List(Of Token), activity.Workflow.Tokens))
        End Function
    End Class

End Namespace

Namespace Laserfiche.Custom.Activities

    ''' <summary>
    ''' Writes a property as an element of its name that holds the value's type and XML, or nothing
    ''' for Nothing, and reads it back.
    ''' </summary>
    Public NotInheritable Class PropertySerializer
        Public Shared Sub Serialize(Of T)(value As T, writer As XmlWriter, propertyName As String)
            writer.WriteStartElement(propertyName)
            If value IsNot Nothing Then
                writer.WriteAttributeString("type", value.GetType().AssemblyQualifiedName)
                Call New XmlSerializer(value.GetType()).Serialize(writer, value)
            End If
            writer.WriteEndElement()
        End Sub

        Public Shared Function Deserialize(Of T)(reader As XmlReader, propertyName As String) As T
            reader.MoveToContent()
            If reader.IsEmptyElement Then
                reader.ReadStartElement(propertyName)
                Return Nothing
            End If
            Dim valueType As Type = Type.GetType(reader.GetAttribute("type"), True)
            reader.ReadStartElement(propertyName)
            Dim value As T = CType(New XmlSerializer(valueType).Deserialize(reader), T)
            reader.ReadEndElement()
            Return value
        End Function
    End Class

End Namespace
