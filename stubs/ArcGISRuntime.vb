' Stand-in for Esri ArcObjects' runtime binding (ESRI.ArcGIS.RuntimeManager, ProductCode), which
' can't be had here. No runtime is ever active and none binds, so the licence stays refused.
Namespace ESRI.ArcGIS

    Public Enum ProductCode
        EngineOrDesktop
    End Enum

    Public NotInheritable Class RuntimeManager
        ''' <summary>
        ''' No ArcGIS runtime is installed, so none is ever active.
        ''' </summary>
        Public Shared ReadOnly Property ActiveRuntime() As Object
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Binding always fails: there is no ArcGIS runtime to bind to.
        ''' </summary>
        Public Shared Function BindLicense(ByVal code As ProductCode) As Boolean
            Return False
        End Function
    End Class

End Namespace
