Imports DocumentExport.DocumentExport

' WinForms panels and the shared licence status are not safe to use from parallel tests.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class PackagingTests
    <Fact>
    Public Sub AssemblyResolveServesTheEmbeddedLicensingLibraryAndNothingElse()
        ' Called directly with no sender, the resolver must hand back the embedded licensing
        ' assembly for a request by that name, and Nothing for any other name, which tells the
        ' runtime this handler cannot resolve it.
        Dim served As Reflection.Assembly = DocumentExportActivity.CurrentDomain_AssemblyResolve(Nothing, New ResolveEventArgs("LogicNP.CryptoLicensing, Version=1.0.0.0, Culture=neutral, PublicKeyToken=null"))
        Assert.Equal("LogicNP.CryptoLicensing", served.GetName().Name)
        Assert.NotNull(served.GetType("LogicNP.CryptoLicensing.CryptoLicense"))
        Assert.Null(DocumentExportActivity.CurrentDomain_AssemblyResolve(Nothing, New ResolveEventArgs("Some.Other.Library, Version=1.0.0.0")))
    End Sub
End Class
