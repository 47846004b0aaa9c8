' Design-time proxy for a workflow activity that exports a document. It holds the destination,
' export and license settings edited in the designer and hands them to the runtime activity named
' in its ActivityType attribute. Each setting has a backing field behind a property whose setter
' raises a change notification only when the value differs. GetProperty, SetProperty, Publish,
' ReadProperties and WriteProperties all route by the same three name constants, so a new setting
' must be added to each of them. Validation requires a non-empty destination path and filename and
' checks that every %(name) token in them is one available to this activity; token renames rewrite
' those strings, and move, remove and token-change notifications re-run validation.
Imports Laserfiche.Workflow.ComponentModel
Imports Laserfiche.Workflow.Activity.Base
Imports Laserfiche.Custom.Activities
Imports Laserfiche.Custom.Activities.Design
Imports Laserfiche.Workflow.Activities.Custom
Imports System.Xml
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Text.RegularExpressions

Namespace DocumentExport.DocumentExport
''' <summary>
''' ActivityType binds this proxy to the runtime class that performs the export. The DefaultProperty
''' string must stay equal to DestinationOptionsPropertyName if that property is renamed.
''' </summary>
<ActivityType(GetType(DocumentExportActivity))>
<DisplayName("Document Export")>
<Description("Custom workflow activity to export a Laserfiche document to a specific path in a selected format.  Version 10.0.3  Copyright 2013-2020 Altador LLC")>
<Category("Altador Toolkit")>
<DynamicActivityImage("DocumentExport.ico", True)>
<ActivityKeywords(New String() {"export", "document"})>
<DefaultProperty("DestinationOptions")>
Public Class DocumentExportActivityProxy
    Inherits CustomSingleEntryActivityProxy
    Implements IWorkflowNotifyTarget

#Region "Properties"
    ''' <summary>
    ''' Destination Options Property Name
    ''' </summary>
    Protected Const DestinationOptionsPropertyName As String = "DestinationOptions"

    ''' <summary>
    ''' Export Options Property Name
    ''' </summary>
    Protected Const ExportOptionsPropertyName As String = "ExportOptions"

    ''' <summary>
    ''' License Dialog Property Name
    ''' </summary>
    Protected Const LicenseDialogPropertyName As String = "LicenseDialog"


    ''' <summary>
    ''' Gets the Destination Options. Sets the Destination Options.
    ''' </summary>
    ''' <returns>The Destination Options.</returns>
    <DisplayName("Export Destination")>
    <SortIndex(12)>
    <CustomEditControl(GetType(DestinationOptionsControl))>
    Public Property DestinationOptions() As DestinationOptions
        Get
            Return Me._DestinationOptions
        End Get
        Set(ByVal value As DestinationOptions)
            ' Object.Equals is True when both sides are Nothing and otherwise defers to the
            ' options type's Equals, so reassigning the same instance raises no notification.
            If Not Object.Equals(Me._DestinationOptions, value) Then
                ' The old value is captured before the overwrite so the notification can carry
                ' both the previous and the new value.
                Dim oldValue As Object = Me._DestinationOptions
                Me._DestinationOptions = value
                Me.OnPropertyChanged(DestinationOptionsPropertyName, oldValue, value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' The default instance lets validation and token renaming read Path and Filename before
    ''' anything is assigned; both dereference this field without a Nothing check.
    ''' </summary>
    Private _DestinationOptions As DestinationOptions = New DestinationOptions()

    ''' <summary>
    ''' Gets the Export Options. Sets the Export Options.
    ''' </summary>
    ''' <returns>The Export Options.</returns>
    <DisplayName("Export Options")>
    <SortIndex(14)>
    <CustomEditControl(GetType(ExportOptionsControl))>
    Public Property ExportOptions() As ExportOptions
        Get
            Return Me._ExportOptions
        End Get
        Set(ByVal value As ExportOptions)
            If Not Object.Equals(Me._ExportOptions, value) Then
                Dim oldValue As Object = Me._ExportOptions
                Me._ExportOptions = value
                Me.OnPropertyChanged(ExportOptionsPropertyName, oldValue, value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as a fresh instance for the same reason as the destination options, so the export
    ''' editor always has an object to show.
    ''' </summary>
    Private _ExportOptions As ExportOptions = New ExportOptions()


    ''' <summary>
    ''' Gets the License Dialog. Sets the License Dialog.
    ''' </summary>
    ''' <returns>The License Dialog.</returns>
    <DisplayName("License Dialog")>
    <SortIndex(16)>
    <CustomEditControl(GetType(LicenseControl))>
    Public Property LicenseDialog() As Object
        Get
            Return Me._LicenseDialog
        End Get
        Set(ByVal value As Object)
            If Not Object.Equals(Me._LicenseDialog, value) Then
                Dim oldValue As Object = Me._LicenseDialog
                Me._LicenseDialog = value
                Me.OnPropertyChanged(LicenseDialogPropertyName, oldValue, value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Typed as Object and starting as Nothing; only its edit control gives it content, and it is
    ''' stored, published and serialized without any cast.
    ''' </summary>
    Private _LicenseDialog As Object = Nothing

#End Region

#Region "Default Entry Selection"
    ''' <summary>
    ''' Re-declared only to attach designer attributes; AllowBinding lets the entry be bound to a
    ''' token, and the value is kept entirely by the base class.
    ''' </summary>
    <DisplayName("Entry")>
    <SortIndex(80)>
    <AllowBinding(True)>
    <UseDefaultEntrySelectionEditControl()>
    Public Overrides Property EntryInformation As EntryInformation82
        Get
            Return MyBase.EntryInformation
        End Get
        Set(value As EntryInformation82)
            MyBase.EntryInformation = value
        End Set
    End Property
#End Region

#Region "Design Time, Validation, and Token Managment Logic"

    Public Overridable Sub OnActivityAdded(workflow As IWorkflow, activity As IActivityProxyEx) Implements IWorkflowNotifyTarget.OnActivityAdded

    End Sub

    Public Overridable Sub OnActivityMoved(workflow As IWorkflow, activity As IActivityProxyEx, previousParent As ICompositeActivityProxyEx, previousIndex As Integer) Implements IWorkflowNotifyTarget.OnActivityMoved
        ' Token resolution depends on the tokens available to this activity in the workflow, so
        ' moving or removing activities re-runs validation to re-check the destination strings.
        workflow.RefreshValidation
    End Sub

    Public Overridable Sub OnActivityRemoved(workflow As IWorkflow, activity As IActivityProxyEx, previousParent As ICompositeActivityProxyEx, previousIndex As Integer) Implements IWorkflowNotifyTarget.OnActivityRemoved
        workflow.RefreshValidation
    End Sub

    Public Overridable Sub OnActivityCopied(workflow As IWorkflow, source As IActivityProxyEx, copy As IActivityProxyEx) Implements IWorkflowNotifyTarget.OnActivityCopied

    End Sub

    Public Overridable Sub OnActivityUpdated(workflow As IWorkflow, activity As IActivityProxyEx, reason As String) Implements IWorkflowNotifyTarget.OnActivityUpdated

        ' Only this exact, case-sensitive reason triggers revalidation; other updates are ignored.
        If reason = "ProvidedTokensChanged" Then
            workflow.RefreshValidation
        End If
    End Sub

    ''' <summary>
    ''' Handles when tokens are renamed. 
    ''' </summary>
    Protected Overrides Sub OnTokenRenamed(oldName As String, newName As String, source As Object, part As String, data As Object)

        ' The base call runs first so properties kept by the base class, such as the entry, are
        ' renamed as well.
        MyBase.OnTokenRenamed(oldName, newName, source, part, data)

        'Tokens are renamed here.  This method provides an excellent place to implement them.


        Dim found As Boolean = False
        ' Path and Filename are checked independently, so a token used in both is renamed in both,
        ' and found records whether either changed.
        Dim newPath As String = String.Empty
        If MyBase.TryUpdateNameOfTokens(Me.DestinationOptions.Path, oldName, newName, part, data, newPath) = True Then
            ' Path is changed on the existing options object rather than through the property
            ' setter, so OnPropertyChanged is not raised; NotifyPropertyRefresh is the only notice
            ' the editor gets.
            Me.DestinationOptions.Path = newPath
            MyBase.NotifyPropertyRefresh(DestinationOptionsPropertyName, False, True, True)
            found = True
        End If

        Dim newFilename As String = String.Empty
        If MyBase.TryUpdateNameOfTokens(Me.DestinationOptions.Filename, oldName, newName, part, data, newFilename) = True Then
            Me.DestinationOptions.Filename = newFilename
            MyBase.NotifyPropertyRefresh(DestinationOptionsPropertyName, False, True, True)
            found = True
        End If

        ' The summary is refreshed once, even when both Path and Filename were rewritten.
        If found = True Then
            MyBase.RefreshActivitySummary()
        End If

    End Sub

    Public Overrides Sub Initialize(workflow As IWorkflow)
        MyBase.Initialize(workflow)
        If (Not object.Equals(workflow, Nothing)) Then
            ' AddressOf Me.Workflow_ActivityPropertyChanged yields an equal delegate each time,
            ' which is what lets Uninitialize detach this same handler.
            AddHandler workflow.ActivityPropertyChanged, AddressOf Me.Workflow_ActivityPropertyChanged

        End If
    End Sub

    Public Overrides Sub Uninitialize(workflow As IWorkflow)
        MyBase.Uninitialize(workflow)
        If (Not object.Equals(workflow, Nothing)) Then
            RemoveHandler workflow.ActivityPropertyChanged, AddressOf Me.Workflow_ActivityPropertyChanged

        End If
    End Sub

#End Region

#Region "Serialization Logic"


    ''' <inheritdoc />
    Public Overrides Function GetPropertyNames() As ReadOnlyCollection(Of String)
        ' Base names come first and are copied into a new list so the three settings can be
        ' appended before returning a read-only view.
        Dim names As List(Of String) = New List(Of String)(MyBase.GetPropertyNames())
        names.Add(DestinationOptionsPropertyName)
        names.Add(ExportOptionsPropertyName)
        names.Add(LicenseDialogPropertyName)
        Return names.AsReadOnly()
    End Function


    ''' <inheritdoc />
    Public Overrides Function GetProperty(propertyName As String) As Object
        ' Any name not matched here falls through to the base class, so inherited properties keep
        ' working.
        If propertyName = DestinationOptionsPropertyName Then
            Return Me.DestinationOptions
        ElseIf propertyName = ExportOptionsPropertyName Then
            Return Me.ExportOptions
        ElseIf propertyName = LicenseDialogPropertyName Then
            Return Me.LicenseDialog
        Else
            Return MyBase.GetProperty(propertyName)
        End If
    End Function

    ''' <inheritdoc />
    Public Overrides Function SetProperty(propertyName As String, value As Object) As Boolean
        If propertyName = DestinationOptionsPropertyName Then
            ' CType throws InvalidCastException for a value of another type, while Nothing passes
            ' through and is stored as is.
            Me.DestinationOptions = CType(value, DestinationOptions)
            Return True
        ElseIf propertyName = ExportOptionsPropertyName Then
            Me.ExportOptions = CType(value, ExportOptions)
            Return True
        ElseIf propertyName = LicenseDialogPropertyName Then
            Me.LicenseDialog = value
            Return True
        Else
            Return MyBase.SetProperty(propertyName, value)
        End If
    End Function


    ''' <inheritdoc />
    Public Overrides Sub Publish(publisher As IWorkflowProxyPublisher)
        MyBase.Publish(publisher)
        ' Copies the current designer values onto the matching properties of the runtime activity
        ' when the workflow is published.
        publisher.AssignToProperty(Me, DestinationOptionsPropertyName, Me.DestinationOptions)
        publisher.AssignToProperty(Me, ExportOptionsPropertyName, Me.ExportOptions)
        publisher.AssignToProperty(Me, LicenseDialogPropertyName, Me.LicenseDialog)
    End Sub

    ''' <inheritdoc />
    Protected Overrides Sub ReadProperties(ByVal reader As XmlReader)
        MyBase.ReadProperties(reader)
        ' The reader is forward-only, so these reads must follow the same order as the writes in
        ' WriteProperties; each value is read as Object and then cast.
        Me.DestinationOptions = CType(PropertySerializer.Deserialize(Of Object)(reader, DestinationOptionsPropertyName), DestinationOptions)
        Me.ExportOptions = CType(PropertySerializer.Deserialize(Of Object)(reader, ExportOptionsPropertyName), ExportOptions)
        Me.LicenseDialog = PropertySerializer.Deserialize(Of Object)(reader, LicenseDialogPropertyName)
    End Sub

    ''' <inheritdoc />
    Protected Overrides Sub WriteProperties(ByVal writer As XmlWriter)
        MyBase.WriteProperties(writer)
        ' Written after the base properties and in the same order that ReadProperties expects.
        PropertySerializer.Serialize(Of Object)(Me.DestinationOptions, writer, DestinationOptionsPropertyName)
        PropertySerializer.Serialize(Of Object)(Me.ExportOptions, writer, ExportOptionsPropertyName)
        PropertySerializer.Serialize(Of Object)(Me.LicenseDialog, writer, LicenseDialogPropertyName)
    End Sub

#End Region

#Region "Validation Logic"

    ''' <inheritdoc />
    Protected Overrides Sub ValidateProperty(ByVal propertyName As String, ByVal collection As IValidationErrorCollection)
        MyBase.ValidateProperty(propertyName, collection)
        ' Each property is validated on its own call by name; as written, only the destination
        ' options can add errors.
        If propertyName = DestinationOptionsPropertyName Then
            ValidateProperty_DestinationOptions(collection)
        End If
        If propertyName = ExportOptionsPropertyName Then
            ValidateProperty_ExportOptions(collection)
        End If
        If propertyName = LicenseDialogPropertyName Then
            ValidateProperty_LicenseDialog(collection)
        End If
    End Sub

    ' Remove this method if you prefer you do not want to enumerate the path and filename for tokens
    Protected Overridable Sub ValidateProperty_DestinationOptions(ByVal collection As IValidationErrorCollection)
        ' An empty path gets one error and skips the token check; otherwise the path's tokens are
        ' verified.
        If (String.IsNullOrEmpty(Me.DestinationOptions.Path)) Then
            collection.AddError("The export destination path cannot be empty.")
        Else
            ResolveTokens(collection, "Path", Me.DestinationOptions.Path)
        End If

        If (String.IsNullOrEmpty(Me.DestinationOptions.Filename)) Then
            collection.AddError("The export destination filename cannot be empty.")
        Else
            ResolveTokens(collection, "Filename", Me.DestinationOptions.Filename)
        End If
    End Sub

    ''' <summary>
    ''' Empty, overridable hook; export options currently add no validation errors.
    ''' </summary>
    Protected Overridable Sub ValidateProperty_ExportOptions(ByVal collection As IValidationErrorCollection)

    End Sub

    Protected Overridable Sub ValidateProperty_LicenseDialog(ByVal collection As IValidationErrorCollection)

    End Sub

    ''' <summary>
    ''' Subscribed in Initialize and detached in Uninitialize, but it performs no action.
    ''' </summary>
    Private Sub Workflow_ActivityPropertyChanged(ByVal sender As Object, ByVal e As Laserfiche.Workflow.ComponentModel.PropertyChangedEventArgs)

    End Sub

    Private Sub ResolveTokens(ByVal collection As IValidationErrorCollection, ByVal tokenPropertyName As String, ByVal tokenValue As String)
        ' The list is the set of tokens available to this activity in its workflow, fetched once
        ' per call.
        Dim availableTokens As List(Of Token) = Me.GetTokenService.RetrieveTokenDataFromContextActivity(Me).GetAllTokens

        ' The lazy pattern captures the text between "%(" and the first ")": for "%(Entry
        ' Name)_%(Date).pdf" it yields "Entry Name" and "Date", and for "%(a(b))" it yields "a(b".
        For Each usedTokenMatch As Match In Regex.Matches(tokenValue, "%\((.*?)\)")
            Dim usedToken As String = usedTokenMatch.Groups(1).ToString
            ' Matching is exact and case-sensitive on FullName; each unresolved occurrence adds
            ' its own error, so a token used twice is reported twice.
            If Not availableTokens.Exists(Function(t) t.FullName = usedToken) Then
                collection.AddError(String.Format("Token '{0}' cannot be resolved in '{1}'.", usedToken, tokenPropertyName))
            End If
        Next usedTokenMatch
    End Sub

#End Region

End Class
End Namespace
