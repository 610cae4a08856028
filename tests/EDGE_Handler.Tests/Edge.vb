Imports System.Reflection

''' <summary>
''' Runs a scenario inside an application domain named "EDGE", where the handler's DetermineIsEdge
''' is true, as in the host program. A scenario is a Shared function; its result must be serializable.
''' </summary>
Public Module Edge
    Private _domain As AppDomain

    <Serializable>
    Public Class EdgeCall
        Public TypeName As String
        Public MethodName As String

        Public Sub Run()
            AppDomain.CurrentDomain.SetData("error", Nothing)
            Try
                AppDomain.CurrentDomain.SetData("result", Type.GetType(TypeName).GetMethod(MethodName).Invoke(Nothing, Nothing))
            Catch ex As TargetInvocationException
                AppDomain.CurrentDomain.SetData("error", ex.InnerException.ToString())
            End Try
        End Sub
    End Class

    ''' <summary>The arguments given to Run, as the scenario reads them in the EDGE domain.</summary>
    Public Function Args() As Object()
        Return CType(AppDomain.CurrentDomain.GetData("args"), Object())
    End Function

    Public Function Run(scenario As Func(Of Object), ParamArray arguments() As Object) As Object
        If _domain Is Nothing Then _domain = AppDomain.CreateDomain("EDGE", Nothing, AppDomain.CurrentDomain.SetupInformation)
        _domain.SetData("args", arguments)
        Dim c As New EdgeCall With {.TypeName = scenario.Method.DeclaringType.AssemblyQualifiedName, .MethodName = scenario.Method.Name}
        _domain.DoCallBack(New CrossAppDomainDelegate(AddressOf c.Run))
        If _domain.GetData("error") IsNot Nothing Then Throw New Exception(CStr(_domain.GetData("error")))
        Return _domain.GetData("result")
    End Function

    ''' <summary>The shipped format, loaded as the host loads it, with the handler attached.</summary>
    Public Function OpenFormat(Optional withDatabase As Boolean = False) As EddFormatDefinition
        Dim dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Formats", "EDGE")
        Dim efd As EddFormatDefinition = EddFormatDefinition.Load(Path.Combine(dir, "EDGE.xsd"), Path.Combine(dir, "EDGE.rvf"))
        If withDatabase Then
            CType(efd.package, EddPackage).Connection = New SyreRa.Common.Data.Connection(Environment.GetEnvironmentVariable("EDGE_DB"), 1)
        End If
        Dim handler As New EDGE_Handler()
        efd.CustomHandler = handler
        handler.AddDataHandlers(efd)
        Return efd
    End Function

    Public Function Errors(row As DataRow, column As String) As String
        Return row.GetColumnError(column)
    End Function
End Module
