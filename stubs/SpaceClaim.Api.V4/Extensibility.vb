' Stand-in for the CAD program's API (SpaceClaim.Api.V4): the interfaces that the host calls on an add-in.
Namespace SpaceClaim.Api.V4.Extensibility

    Public Interface IExtensibility
        Function Connect() As Boolean
        Sub Disconnect()
    End Interface

    Public Interface ICommandExtensibility
        Sub Initialize()
    End Interface

    Public Interface IRibbonExtensibility
        Function GetCustomUI() As String
    End Interface

End Namespace
