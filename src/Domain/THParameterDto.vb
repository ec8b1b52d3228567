Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' Everything the Theatre Parameter page saves for one hospital in one call.
    ''' </summary>
    Public Class THParameterDto
        Public Property IEmode As String
        Public Property DefaultOutlet As String
        Public Property QueryBackDays As Integer
        Public Property BlockBackDays As Integer
        Public Property changeOutletStatus As String
        Public Property MedicalStores As List(Of MedicalStoresInTHParameterDto)
        Public Property NurseParamList As List(Of NurseparamInTHParameterDto)
        Public Property SurgeryRequestparamlist As List(Of SurgeryRequestparamDto)
    End Class

    ''' <summary>
    ''' A checked medical store, by its store code.
    ''' </summary>
    Public Class MedicalStoresInTHParameterDto
        Public Property Store As String
    End Class

    ''' <summary>
    ''' One outlet row. An empty NsKey marks a row that is not stored yet.
    ''' </summary>
    Public Class NurseparamInTHParameterDto
        Public Property NsKey As String
        Public Property Outlet As String
        Public Property Pharmacy As String
        Public Property Pcounter As String
        Public Property Lab As String
        Public Property Lcounter As String
        Public Property showSR As String
        Public Property idleTime As String
    End Class

    ''' <summary>
    ''' The surgery-request, approval, alert, SMS, fee and display settings, each "Y" or "N"
    ''' unless named otherwise.
    ''' </summary>
    Public Class SurgeryRequestparamDto
        Public Property EnableRegistration As String
        Public Property Anesthesiologistreq As String
        Public Property AllowNonConfirmedRqst As String
        Public Property Diagnosistreq As String
        Public Property ShowPaymenttype As String
        Public Property AlertAvlSurgeon As String
        Public Property AlertAvlAnth As String
        Public Property AlertAvlCircular As String
        Public Property AlertAvlEquipt As String
        Public Property AlertAvlScruNurse As String
        Public Property AproSurgeon As String
        Public Property AproAnth As String
        Public Property AproEquipt As String
        Public Property AproCirNurse As String
        Public Property AproScrubNurse As String
        Public Property EMGSMSAnth As String
        Public Property EMGSMSSurgeon As String
        Public Property EMGSMSNurse As String
        Public Property StenClosur As String
        Public Property ShowBookingType As String
        Public Property ShowOtherDetl As String
        ''' <summary>Hours to wait for an approval.</summary>
        Public Property ApprovalTimingRange As Integer
        ''' <summary>"N" normal, "Y" incentive or "C" contribution.</summary>
        Public Property AllowSurgeryFee As String
        ''' <summary>Fee service codes; empty for none.</summary>
        Public Property SurgeonFee As String
        Public Property AnesthesiologistFee As String
        Public Property AnesthesiaFee As String
    End Class

End Namespace
