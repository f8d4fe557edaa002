' Stand-in for Esri ArcObjects' licence initialization (ESRI.ArcGIS.esriSystem), which can't be
' had here. Initialize always refuses: no licence is ever checked out.
Namespace ESRI.ArcGIS.esriSystem

    Public Enum esriLicenseStatus
        esriLicenseNotLicensed
        esriLicenseCheckedOut
    End Enum

    Public Enum esriLicenseExtensionCode
        esriLicenseExtensionCodeSpatialAnalyst
    End Enum

    Public Interface IAoInitialize
        Function Initialize(ByVal intProductCode As Integer) As esriLicenseStatus
        Function CheckInExtension(ByVal code As esriLicenseExtensionCode) As esriLicenseStatus
        Sub Shutdown()
    End Interface

    Public Class AoInitialize
        Implements IAoInitialize

        ''' <summary>
        ''' There is no licence server: every product code is refused.
        ''' </summary>
        Public Function Initialize(ByVal intProductCode As Integer) As esriLicenseStatus Implements IAoInitialize.Initialize
            Return esriLicenseStatus.esriLicenseNotLicensed
        End Function

        Public Function CheckInExtension(ByVal code As esriLicenseExtensionCode) As esriLicenseStatus Implements IAoInitialize.CheckInExtension
            Return esriLicenseStatus.esriLicenseNotLicensed
        End Function

        Public Sub Shutdown() Implements IAoInitialize.Shutdown
        End Sub
    End Class

End Namespace
