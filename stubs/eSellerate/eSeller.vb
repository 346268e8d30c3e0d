' Stand-in for the licensing COM control (ProgId "eSellerateControl.365") that webkitwrapper creates.
' It always refuses: no serial number validates, activates or deactivates.
Imports System.Runtime.InteropServices

Namespace ESELLERATECONTROL365Lib

    Public Interface eSeller
        Function ValidateSerialNumber(ByVal serialNumber As String, ByVal nameBasedKey As String, ByVal extraData As String, ByVal controlCode As String) As Integer
        Function ValidateActivation(ByVal publisherId As String, ByVal activationId As String, ByVal serialNumber As String) As Integer
        Function ActivateSerialNumber(ByVal publisherId As String, ByVal activationId As String, ByVal serialNumber As String, ByVal showUI As Integer) As Integer
        Function ManualActivateSerialNumber(ByVal publisherId As String, ByVal activationId As String, ByVal serialNumber As String, ByVal productName As String, ByVal activationKey As String) As Integer
        Function DeactivateSerialNumber(ByVal publisherId As String, ByVal activationId As String, ByVal serialNumber As String, ByVal showUI As Integer) As Integer
    End Interface

    <ComVisible(True), ProgId("eSellerateControl.365")>
    Public Class eSellerClass
        Implements eSeller

        ' General error, as the control reports it.
        Private Const GeneralError As Integer = -25002

        Public Function ValidateSerialNumber(ByVal serialNumber As String, ByVal nameBasedKey As String, ByVal extraData As String, ByVal controlCode As String) As Integer Implements eSeller.ValidateSerialNumber
            Return 0
        End Function

        Public Function ValidateActivation(ByVal publisherId As String, ByVal activationId As String, ByVal serialNumber As String) As Integer Implements eSeller.ValidateActivation
            Return GeneralError
        End Function

        Public Function ActivateSerialNumber(ByVal publisherId As String, ByVal activationId As String, ByVal serialNumber As String, ByVal showUI As Integer) As Integer Implements eSeller.ActivateSerialNumber
            Return GeneralError
        End Function

        Public Function ManualActivateSerialNumber(ByVal publisherId As String, ByVal activationId As String, ByVal serialNumber As String, ByVal productName As String, ByVal activationKey As String) As Integer Implements eSeller.ManualActivateSerialNumber
            Return GeneralError
        End Function

        Public Function DeactivateSerialNumber(ByVal publisherId As String, ByVal activationId As String, ByVal serialNumber As String, ByVal showUI As Integer) As Integer Implements eSeller.DeactivateSerialNumber
            Return GeneralError
        End Function
    End Class

End Namespace
