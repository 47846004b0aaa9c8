' The example start. It plays the workflow designer's and the workflow server's part for one
' Document Export activity saved in a workflow file, whose workflow provides the tokens Entry Name,
' Entry ID and Date:
'   design <workflow.xml>                        edit the activity in its panels, save, validate
'   run <workflow.xml> <document name> [file...] export a document made of the files
'   rename-token <workflow.xml> <old> <new>      rename a token in the saved activity

Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports System.Workflow.ComponentModel
Imports DocumentExport.DocumentExport
Imports DocumentExport.DocumentExport.DocumentExport
Imports Laserfiche.Custom.Activities
Imports Laserfiche.Custom.Activities.Design
Imports Laserfiche.UI.EditPanel
Imports Laserfiche.Workflow.ComponentModel
Imports LFSO90Lib

Module Program

    Function Main(args As String()) As Integer
        If args.Length = 2 AndAlso args(0) = "design" Then
            Design(args(1))
        ElseIf args.Length >= 3 AndAlso args(0) = "run" Then
            Run(args(1), args(2), args.Skip(3).ToArray())
        ElseIf args.Length = 4 AndAlso args(0) = "rename-token" Then
            Dim proxy As DocumentExportActivityProxy = LoadActivity(args(1))
            proxy.RenameToken(args(2), args(3))
            SaveActivity(proxy, args(1))
        Else
            Console.Error.WriteLine("usage: design <workflow.xml> | run <workflow.xml> <document name> [file...] | rename-token <workflow.xml> <old> <new>")
            Return 2
        End If
        Return 0
    End Function

    ''' <summary>The activity saved in the file, or a new one, in a workflow that provides the tokens.</summary>
    Private Function LoadActivity(workflowPath As String) As DocumentExportActivityProxy
        Dim proxy As New DocumentExportActivityProxy()
        If File.Exists(workflowPath) Then
            Using reader As XmlReader = XmlReader.Create(workflowPath)
                proxy.ReadXml(reader)
            End Using
        End If
        Dim workflow As New Workflow()
        workflow.Tokens.AddRange({New Token("Entry Name"), New Token("Entry ID"), New Token("Date")})
        workflow.AddActivity(proxy)
        Return proxy
    End Function

    Private Sub SaveActivity(proxy As DocumentExportActivityProxy, workflowPath As String)
        Using writer As XmlWriter = XmlWriter.Create(workflowPath, New XmlWriterSettings With {.Indent = True})
            proxy.WriteXml(writer)
        End Using
    End Sub

    Private Sub PrintValidationErrors(proxy As DocumentExportActivityProxy)
        For Each message As String In proxy.Validate()
            Console.WriteLine("Validation error: " & message)
        Next
    End Sub

    ''' <summary>One panel for each property that has a custom edit control, in SortIndex order.</summary>
    Private Sub Design(workflowPath As String)
        Dim proxy As DocumentExportActivityProxy = LoadActivity(workflowPath)
        Dim isReadOnly As Boolean = File.Exists(workflowPath) AndAlso New FileInfo(workflowPath).IsReadOnly
        ' The panels are laid out for a font of 6 x 13 and set fixed heights when a value loads; this
        ' font measures that under Mono. Each panel joins the layout before its value loads, so the
        ' inherited font rescales its controls first.
        Dim layout As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True,
                                                .Font = New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 7.5F)}
        For Each editedProperty As PropertyInfo In proxy.GetType().GetProperties().
                Where(Function(p) p.GetCustomAttribute(Of CustomEditControlAttribute)() IsNot Nothing).
                OrderBy(Function(p) p.GetCustomAttribute(Of SortIndexAttribute)().Index)
            Dim panel As EditPanelControlBase = CType(Activator.CreateInstance(editedProperty.GetCustomAttribute(Of CustomEditControlAttribute)().ControlType), EditPanelControlBase)
            layout.Controls.Add(New Label With {.Text = editedProperty.GetCustomAttribute(Of ComponentModel.DisplayNameAttribute)().DisplayName,
                                                .AutoSize = True, .Font = New Drawing.Font(layout.Font, Drawing.FontStyle.Bold)})
            layout.Controls.Add(panel)
            panel.Context = New EditPanelContext(proxy, editedProperty.Name)
            panel.RefreshValue()
            panel.ReadOnly = isReadOnly
        Next
        Using form As New Form With {.Text = "Document Export" & If(isReadOnly, " (read-only)", ""), .Width = 300, .Height = 800}
            form.Controls.Add(layout)
            Application.Run(form)
        End Using
        If Not isReadOnly Then SaveActivity(proxy, workflowPath)
        PrintValidationErrors(proxy)
    End Sub

    ''' <summary>
    ''' Publishes the activity and runs it on a document made of the files: each .txt file is a page
    ''' with its text, any other file is the electronic document.
    ''' </summary>
    Private Sub Run(workflowPath As String, documentName As String, files As String())
        Dim proxy As DocumentExportActivityProxy = LoadActivity(workflowPath)
        PrintValidationErrors(proxy)
        Dim activity As DocumentExportActivity = CType(New WorkflowProxyPublisher().Publish(proxy), DocumentExportActivity)

        Dim document As New LFDocument With {.ID = 1, .Name = documentName,
            .LastChanged = files.Select(AddressOf File.GetLastWriteTime).DefaultIfEmpty(Date.Now).Max()}
        For Each fileName As String In files
            If Path.GetExtension(fileName).ToLowerInvariant() = ".txt" Then
                document.Pages.Texts.Add(File.ReadAllText(fileName))
            Else
                document.ElectFile = New LFElectFile(Path.GetExtension(fileName).TrimStart("."c), File.ReadAllBytes(fileName))
            End If
        Next
        Dim repository As New LFDatabase()
        repository.AddEntry(document)

        Dim context As New ActivityExecutionContext With {.Repository = repository, .StartingEntry = New EntryInformation82 With {.Id = document.ID}}
        context.Tokens("Entry Name") = documentName
        context.Tokens("Entry ID") = CStr(document.ID)
        context.Tokens("Date") = Date.Today.ToString("yyyy-MM-dd")
        activity.Execute(context)
        context.Log.ForEach(AddressOf Console.WriteLine)
    End Sub

End Module
