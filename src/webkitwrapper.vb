''' <summary>
''' Wraps the eSellerate COM control to activate, check and deactivate the product license for the
''' current user. Construction first makes sure the control can be created, registering its DLL if
''' it cannot, so that later calls can create it. checkWebKit and unCheckWebKit both read the serial
''' number from a per-user registry key and fall back to the copy in PlumGlobals.dataAccess. Both
''' also update the shared PlumGlobals.WebkitValid flag, which checkWebKit uses to skip repeat
''' checks once it is set.
''' </summary>
Public Class webkitwrapper

	''' <summary>
	''' Outcome of the last check: 100 valid, -1000 activation failed or declined, -999 serial
	''' number rejected.
	''' </summary>
	Private glPurchaseStatus As Integer
	Public Sub New()
		initESellerate()
	End Sub
	''' <summary>
	''' Returns 100 when the license is already known valid or activation succeeds, and -1000 when
	''' activation fails or is declined. It returns 1 when no serial number is stored, when the
	''' serial is rejected, or when an exception occurs. With bForceManual set, a needed activation
	''' goes straight to manual activation instead of online activation.
	''' </summary>
	Public Function checkWebKit(Optional ByVal bForceManual As Boolean = False) As Integer

        Dim strSerialNumber As String = 0


		Dim ESellerate As ESELLERATECONTROL365Lib.eSeller
		Dim lRetCode As Integer
		Dim lActResult As Integer
		Dim bIsAlreadyActivated As Boolean
		Dim szCompanyCode As String
		Dim szProductName As String
        Dim szControlCode As String

		Dim aRegKey As String

        ESellerate = Nothing
		lRetCode = 0
		lActResult = 0
		bIsAlreadyActivated = False
		szCompanyCode = "YOUR_PUBLISHER_ID"
		szProductName = "YOUR_ACTIVATION_ID"
        szControlCode = "YOUR_CONTROL_CODE"
        '!--- This product activation uses the 32bit \ 64 bit Windows registry (depends on OS being used).
		aRegKey = "HKEY_CURRENT_USER\Software\com.aldebex.ems2012"

        ' Once a check has succeeded, no COM call or registry read is repeated.
        If PlumGlobals.WebkitValid = True Then
            checkWebKit = 100
            Exit Function
        End If

		Try
			bIsAlreadyActivated = True

			ESellerate = CreateObject("eSellerateControl.365")

			'!--- Are we already activated?

			strSerialNumber = My.Computer.Registry.GetValue(aRegKey, "SerialNumber", "")

			' With no serial in the registry, it is seeded from the stored value so later reads
			' find it there.
			If Len(strSerialNumber) = 0 Then
				If PlumGlobals.dataAccess.aWebKitVersion <> "" Then
					My.Computer.Registry.SetValue(aRegKey, "SerialNumber", PlumGlobals.dataAccess.aWebKitVersion)
					strSerialNumber = PlumGlobals.dataAccess.aWebKitVersion
				End If
			End If

			' With nothing to validate, the method returns 1 without prompting the user.
			If Len(strSerialNumber) = 0 Then
				lRetCode = 0 '!--- MONO
				Return 1
			End If

			' Only a positive result counts as a valid serial; zero or negative goes to the
			' clear-out branch below.
			lRetCode = ESellerate.ValidateSerialNumber(strSerialNumber, "", "", szControlCode)

			If lRetCode > 0 Then '!--- leave time for validate serial number to not error and/or to be used?
				lActResult = ESellerate.ValidateActivation(szCompanyCode, szProductName, strSerialNumber)

				' Because bIsAlreadyActivated is set True above, activation is attempted only when
				' ValidateActivation returned a nonzero code.
				If Not (lActResult = 0) Or Not bIsAlreadyActivated Then
					If Not bForceManual Then
						lActResult = ESellerate.ActivateSerialNumber(szCompanyCode, szProductName, strSerialNumber, 1)
					Else
						' The value -2 routes to the manual-activation case of the Select below.
						lActResult = -2
					End If
				End If

				Try '!--- reset mouse cursor
					' Resets the first open form's cursor; any exception here is swallowed so it
					' cannot abort the check.
					If My.Application.OpenForms.Count > 0 Then
						My.Application.OpenForms(0).Cursor = Cursors.Default
					End If
				Catch ex As Exception

				End Try

				' Each listed error code shows its own message and records -1000. Only 0, or a
				' manual activation that returns 0, sets the shared valid flag.
				Select Case lActResult
					Case -25000 '-kENOTAUTH, // Not authorized
						lRetCode = MsgBox("Product activation for " & PlumGlobals.getAppTitle & " failed. Please contact aldebex support for further information.(Error = -25000)", vbExclamation, PlumGlobals.getAppTitle)
						glPurchaseStatus = -1000
					Case -25001  'kECANTCONNECT, // Can't connect to router
                        lRetCode = MsgBox("Product activation for " & PlumGlobals.getAppTitle & " failed. Our server may not have finished processing your order yet. Please recheck your serial number and try again in a few minutes. (Error = -25001)", vbExclamation, PlumGlobals.getAppTitle)
                        glPurchaseStatus = -1000
					Case -25002 'kESERROR;       // General error
                        lRetCode = MsgBox("Product activation for " & PlumGlobals.getAppTitle & " failed. Please contact aldebex support for further information.(Error = -25002)", vbExclamation, PlumGlobals.getAppTitle)
                        glPurchaseStatus = -1000
					Case -25003 '' kENOCONN,             // No connection has been established
                        lRetCode = MsgBox("Product activation for " & PlumGlobals.getAppTitle & " failed. Please contact aldebex support for further information.(Error = -25003)", vbExclamation, PlumGlobals.getAppTitle)
                        glPurchaseStatus = -1000
					Case -25004 '' //kEALREADYCONN     // A connection has already been made
                        lRetCode = MsgBox("Product activation for " & PlumGlobals.getAppTitle & " failed. Please contact aldebex support for further information.(Error = -25004)", vbExclamation, PlumGlobals.getAppTitle)
						glPurchaseStatus = -1000
					Case -25005 '// The product key has already been activated on this computer
                        lRetCode = MsgBox("Product activation for " & PlumGlobals.getAppTitle & ". " & PlumGlobals.getAppTitle & " has already been registered on another computer. Please contact aldebex support for further information.(Error = -25005", vbExclamation, PlumGlobals.getAppTitle)
						glPurchaseStatus = -1000
					Case -25009 '// The serial number is only valid on a single computer
                        lRetCode = MsgBox("Product activation for " & PlumGlobals.getAppTitle & ". " & PlumGlobals.getAppTitle & " has already been registered on another computer. Please contact aldebex support for further information.(Error = -25009", vbExclamation, PlumGlobals.getAppTitle)
						glPurchaseStatus = -1000
					Case 0 '' SUCCESS!

						glPurchaseStatus = 100 '' VALID!!!!
                        PlumGlobals.WebkitValid = True
					' On the bForceManual path lActResult is -2, so manual activation runs here
					' without asking the user.
					Case -2 'kSeManualActivation - more info - next check we should use Manual Activation (usually do to a network firewall issue.)
						If ESellerate.ManualActivateSerialNumber(szCompanyCode, szProductName, strSerialNumber, "Electric Mobile Simulator 2012", "") = 0 Then
							glPurchaseStatus = 100 '' VALID!!!!
                            PlumGlobals.WebkitValid = True
						Else
							glPurchaseStatus = -1000
                            PlumGlobals.WebkitValid = False
						End If

					' For an unknown code, after the warning the user may opt into manual
					' activation; declining leaves -1000.
					Case Else
                        lRetCode = MsgBox("Product activation for " & PlumGlobals.getAppTitle & ". Failed - unrecognized error code: " & lActResult & "  Please be sure you have a valid Internet connection and that all virus scanning, firewall, and proxy server software is temporarily disabled.", vbExclamation, PlumGlobals.getAppTitle)
						'!--- example of manual activation - where you already have the purchased serialnumber stored in your database
                        If (Not ESellerate Is Nothing AndAlso MsgBox("In some network/firewall/security configurations, manual product activation may be necessary.  Would you like to attempt to manually activate the product?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, PlumGlobals.getAppTitle) = MsgBoxResult.Yes) Then
                            If (ESellerate.ManualActivateSerialNumber(szCompanyCode, szProductName, strSerialNumber, "Electric Mobile Simulator 2012", "") = 0) Then
                                glPurchaseStatus = 100 '' VALID!!!!
                                PlumGlobals.WebkitValid = True
                            Else
                                glPurchaseStatus = -1000
                            End If
                        Else
                            glPurchaseStatus = -1000
                        End If
				End Select
				' Returns from inside the Try, so Finally still releases the control.
				Return glPurchaseStatus
			Else
				'!--- clear out old one
                Try '!--- reset mouse cursor
                    If My.Application.OpenForms.Count > 0 Then
                        My.Application.OpenForms(0).Cursor = Cursors.Default
                    End If
                Catch ex As Exception

                End Try
                ' A rejected serial is erased from both the stored value and the registry, so the
                ' next check starts empty. The -999 stays only in the field, because this path
                ' falls through to Return 1.
                PlumGlobals.dataAccess.aWebKitVersion = ""
                My.Computer.Registry.SetValue(aRegKey, "SerialNumber", "")
                glPurchaseStatus = -999
				MsgBox("Invalid serial number.  Please make sure your serial number has been entered exactly as it appeared on your order confirmation.", MsgBoxStyle.Exclamation, PlumGlobals.getAppTitle)
			End If
		Catch ex2 As Exception
			' Any COM or registry exception is reported here, and the method then ends at Return
			' 1.
			MsgBox("Unexpected initialization error: " & ex2.Message & ".", vbExclamation, PlumGlobals.getAppTitle)
		Finally
            ' Drops the control reference on every path through the Try, including the Returns
            ' inside it.
            ESellerate = Nothing
		End Try


		Return 1

	End Function
	''' <summary>
	''' Native entry point that registers the control's DLL when the control cannot be created.
	''' </summary>
	<Runtime.InteropServices.DllImport("stkit.dll", CharSet:=Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
	Private Shared Function DLLSelfRegister(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lps As String) As Integer

	End Function
    ''' <summary>
    ''' Called from the constructor. Under On Error Resume Next a failed CreateObject does not
    ''' throw. Error 429 (ActiveX component can't create object) triggers registration of
    ''' eselleratecontrol365.dll from the system directory.
    ''' </summary>
    Private Sub initESellerate()
        On Error Resume Next
        Dim strSysDir As String
        Dim ESellerate As ESELLERATECONTROL365Lib.eSeller
        Dim lRetCode As Integer

        '!--- Get the local system directory.
        strSysDir = Environment.GetFolderPath(Environment.SpecialFolder.System)

        '!--- Create eSellerate Control
        ESellerate = CreateObject("eSellerateControl.365")

        If Err.Number = 429 Then

            '!--- If Create object fails, register eSellerate Control
            Err.Clear()
            lRetCode = DLLSelfRegister(strSysDir + "\eselleratecontrol365.dll")

            ' A nonzero registration result is fatal: the user is warned and the process exits.
            If lRetCode Then
                MsgBox("Unable to initialize eSellerate Engine.", MsgBoxStyle.Exclamation, PlumGlobals.getAppTitle)
                Application.Exit()
                End
            End If
        End If

        '!--- Release control.

        ESellerate = Nothing

    End Sub
    ''' <summary>
    ''' Asks for confirmation, then deactivates the stored serial number. Returns True only when the
    ''' control reports 0, after which the serial is cleared everywhere and the shared valid flag is
    ''' reset. Returns False if the user declines, no serial is found, or the control reports an
    ''' error.
    ''' </summary>
    Public Function unCheckWebKit() As Boolean
        Dim strSerialNumber As String
        Dim lRetCode As Long
        Dim ESellerate As ESELLERATECONTROL365Lib.eSeller

        Dim szCompanyCode As String
        Dim szProductName As String
        Dim szControlCode As String
        Dim aRegKey As String
       
        szCompanyCode = "YOUR_PUBLISHER_ID"
        szProductName = "YOUR_ACTIVATION_ID"
        szControlCode = "YOUR_CONTROL_CODE"


        aRegKey = "HKEY_CURRENT_USER\Software\com.aldebex.ems2012"

        If MsgBox("Are you sure you want to deactivate your license?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, PlumGlobals.getAppTitle) = MsgBoxResult.No Then
            unCheckWebKit = False
            Exit Function
        End If

        ' Same lookup and registry seeding as in checkWebKit.
        strSerialNumber = My.Computer.Registry.GetValue(aRegKey, "SerialNumber", "")

        If Len(strSerialNumber) = 0 Then
            If PlumGlobals.dataAccess.aWebKitVersion <> "" Then
                My.Computer.Registry.SetValue(aRegKey, "SerialNumber", PlumGlobals.dataAccess.aWebKitVersion)
                strSerialNumber = PlumGlobals.dataAccess.aWebKitVersion
            End If
        End If

        ' With no serial anywhere there is nothing to deactivate, and no message is shown.
        If Len(strSerialNumber) = 0 Then
            unCheckWebKit = False
            Exit Function
        End If

        ' This method has no Try, so an exception from creating or calling the control propagates
        ' to the caller.
        ESellerate = CreateObject("eSellerateControl.365")
       'deactivate
        lRetCode = ESellerate.DeactivateSerialNumber(szCompanyCode, szProductName, strSerialNumber, 1)

        Select Case lRetCode
            Case 0        '!--- SUCCESS
                PlumGlobals.dataAccess.aWebKitVersion = ""
                My.Computer.Registry.SetValue(aRegKey, "SerialNumber", "")
                PlumGlobals.WebkitValid = False
                unCheckWebKit = True
            Case Else
                MsgBox("Deactivate license failed" & vbCrLf & vbCrLf & "Error code - " & lRetCode, MsgBoxStyle.Exclamation, PlumGlobals.getAppTitle)
                unCheckWebKit = False
        End Select

     
    End Function
End Class
