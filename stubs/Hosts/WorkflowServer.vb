' Stand-in for the workflow server's custom activity SDK and for WF3's ActivityExecutionContext: a
' run gets its repository, starting entry and token values from the context, and its log goes back
' there. Execute is the server's part: options, the module, its results, the log.

Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Workflow.ComponentModel
Imports System.Xml.Serialization
Imports LFSO90Lib

Namespace System.Workflow.ComponentModel

    ''' <summary>What the host gives one run of an activity, and the workflow log it writes.</summary>
    Public Class ActivityExecutionContext
        Public Property Repository As ILFDatabase
        Public Property StartingEntry As Laserfiche.Custom.Activities.EntryInformation82
        Public ReadOnly Property Tokens As New Dictionary(Of String, String)
        Public ReadOnly Property Log As New List(Of String)
    End Class

End Namespace

Namespace Laserfiche.Custom.Activities

    ''' <summary>An entry by its ID; the starting entry of a run, or the one an activity names.</summary>
    Public Class EntryInformation82
        Public Property Id As Integer
    End Class

    Public Class AuthenticationInformation
        Public Property Database As ILFDatabase
    End Class

    Public Class CustomTaskOptions
        Private ReadOnly _properties As New Dictionary(Of String, String)

        Public Property PrimaryEntry As EntryInformation82
        Public Property AuthenticationInformation As AuthenticationInformation

        Public Sub SetProperty(name As String, value As String)
            _properties(name) = value
        End Sub

        Public Function GetProperty(name As String) As String
            Return _properties(name)
        End Function
    End Class

    Public Class CustomTaskResults
        Private ReadOnly _results As List(Of Object)

        Public Sub New(results As List(Of Object))
            _results = results
        End Sub

        Public Function GetFirstResult(Of T)() As T
            Return _results.OfType(Of T)().First()
        End Function
    End Class

    Public Class ConnectionWrapper
        Implements IDisposable

        Public Sub New(database As ILFDatabase)
            Me.Database = database
        End Sub

        Public ReadOnly Property Database As ILFDatabase

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class CustomTaskModuleBase
        Protected MustOverride Sub OnExecute(options As CustomTaskOptions, results As List(Of Object))

        Friend Sub Execute(options As CustomTaskOptions, results As List(Of Object))
            OnExecute(options, results)
        End Sub

        Protected Function OpenConnection90(authentication As AuthenticationInformation) As ConnectionWrapper
            Return New ConnectionWrapper(authentication.Database)
        End Function
    End Class

    Public MustInherit Class CustomSingleEntryTaskActivity
        Private _context As ActivityExecutionContext

        Public Property EntryInformation As EntryInformation82

        Public MustOverride ReadOnly Property TaskModuleType As Type

        Protected Overridable ReadOnly Property IsLongRunning As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>Runs the activity on the entry it names, or else on the starting entry.</summary>
        Public Sub Execute(executionContext As ActivityExecutionContext)
            _context = executionContext
            Dim options As New CustomTaskOptions With {
                .PrimaryEntry = If(EntryInformation, executionContext.StartingEntry),
                .AuthenticationInformation = New AuthenticationInformation With {.Database = executionContext.Repository}}
            SetTaskOptions(executionContext, options)
            Dim results As New List(Of Object)
            CType(Activator.CreateInstance(TaskModuleType), CustomTaskModuleBase).Execute(options, results)
            ProcessResults(executionContext, New CustomTaskResults(results))
        End Sub

        Protected Overridable Sub SetTaskOptions(executionContext As ActivityExecutionContext, options As CustomTaskOptions)
        End Sub

        Protected Overridable Sub ProcessResults(executionContext As ActivityExecutionContext, results As CustomTaskResults)
        End Sub

        ''' <summary>Replaces each %(name) whose name the context has with its value.</summary>
        Protected Function ResolveTokensInText(executionContext As ActivityExecutionContext, text As String) As String
            Return Regex.Replace(text, "%\((.*?)\)", Function(m) If(executionContext.Tokens.ContainsKey(m.Groups(1).Value), executionContext.Tokens(m.Groups(1).Value), m.Value))
        End Function

        Protected Sub TrackInformation(message As String)
            _context.Log.Add("Information: " & message)
        End Sub

        Protected Sub TrackWarning(message As String)
            _context.Log.Add("Warning: " & message)
        End Sub

        Protected Sub TrackError(message As String)
            _context.Log.Add("Error: " & message)
        End Sub
    End Class

    ''' <summary>Turns an object into XML text and back.</summary>
    Public NotInheritable Class ObjectSerializer
        Public Shared Function Serialize(value As Object) As String
            Using writer As New StringWriter
                Call New XmlSerializer(value.GetType()).Serialize(writer, value)
                Return writer.ToString()
            End Using
        End Function

        Public Shared Function Deserialize(Of T)(text As String) As T
            Using reader As New StringReader(text)
                Return CType(New XmlSerializer(GetType(T)).Deserialize(reader), T)
            End Using
        End Function
    End Class

End Namespace
