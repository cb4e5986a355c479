' Holds one user's settings in memory and moves them to and from two registry key groups under
' HKCU. The connection and logon values sit under gstrSystemKeys(0), and every other setting sits
' under gstrSystemKeys(7). LoadFromRegistry fills the fields, callers read or change them through
' the properties, and nothing reaches the registry until SaveToRegistry or SaveLastRef is called.
' Clear first restores built-in defaults and then writes them straight back, replacing whatever
' was stored.
Imports FenbeNix.Net
Imports FenbeNix.Common

Public Class clsUserOptions

#Region "Member variables"

	''' <summary>
	''' Stored under keys separate from mintZoomPort and mintZoomLand, so the two pairs of zoom
	''' values never overwrite each other.
	''' </summary>
	Private mintDefaultExcelZoomPort As Integer
	Private mintDefaultExcelZoomLand As Integer

	Private mstrMyEmailAddress As String

	Private mstrServerName As String
	Private mstrDatabaseName As String
	Private mstrUserName As String
	Private mblnExistingUser As Boolean
	Private mblnAutoConnect As Boolean
	Private mstrLogonCaption As String

	Private mstrNewWB As String
	Private mintZoomPort As Integer
	Private mintZoomLand As Integer

	''' <summary>
	''' Kept as a Short because LoadFromRegistry converts it with Convert.ToInt16; the registry
	''' value is in minutes.
	''' </summary>
	Private mintConnectionTimeout As Short

	Private mstrMyRequisitionerName As String
	''' <summary>
	''' Persisted under the key "Next Requisition Ref", not under a key matching the field name; the
	''' Short limit is 32767.
	''' </summary>
	Private mintLastPersonalRequisitionRef As Short

	Private mstrTemplatesFolder As String

	Private mstrPrintOutputFolder As String
	Private mstrRequisitionOutputFolder As String
	Private mstrReportOutputFolder As String

	Private mblnShowACinAccountCombos As Boolean

	Private mstrMyLocation As String
	Private mstrMySubLocation As String

#End Region

	''' <summary>
	''' Reads fields in the order written, so a failure stops the remaining reads. For example,
	''' "yes" under "AutoConnect" makes Convert.ToBoolean throw, and every field after it keeps its
	''' earlier value (empty or zero on a fresh instance).
	''' </summary>
	Public Sub LoadFromRegistry()
		Try
			mintDefaultExcelZoomPort = ssReadKeyInHKCU(gstrSystemKeys(7), "Excel Zoom Port", "100", False)
			mintDefaultExcelZoomLand = ssReadKeyInHKCU(gstrSystemKeys(7), "Excel Zoom Land", "85", False)

			Dim strComputerName As String = My.Computer.Name
			' On this fixed set of machine names the email fallback is a preset address; on any
			' other machine it is empty.
			If strComputerName = "DEV05.example" OrElse strComputerName = "DEVL06.example" OrElse strComputerName = "LAPTOP2.example" OrElse strComputerName = "DEV21.example" OrElse strComputerName = "LAPTOP3.example" Then
				mstrMyEmailAddress = ssReadKeyInHKCU(gstrSystemKeys(7), "My Email", "helpdesk@example.com", False)
			Else
				mstrMyEmailAddress = ssReadKeyInHKCU(gstrSystemKeys(7), "My Email", "", False)
			End If

			mstrServerName = ssReadKeyInHKCU(gstrSystemKeys(0), "Server", "", False)
			mstrDatabaseName = ssReadKeyInHKCU(gstrSystemKeys(0), "Database", "", False)
			mstrUserName = ssReadKeyInHKCU(gstrSystemKeys(0), "UserName", "", False)
			' Convert.ToBoolean accepts only "True" or "False", in any letter case; SaveToRegistry
			' writes exactly those through Boolean.ToString.
			mblnExistingUser = Convert.ToBoolean(ssReadKeyInHKCU(gstrSystemKeys(0), "Existing User", "False", False))
			mblnAutoConnect = Convert.ToBoolean(ssReadKeyInHKCU(gstrSystemKeys(0), "AutoConnect", "False", False))
			mstrLogonCaption = ssReadKeyInHKCU(gstrSystemKeys(0), "Logon Caption", "Enter your password", False)

			mstrNewWB = ssReadKeyInHKCU(gstrSystemKeys(7), "NewWB", "N", False)
			' Convert.ToInt16 throws on non-numeric text or on values outside -32768..32767, which
			' sends control to the Catch block below.
			mintZoomPort = Convert.ToInt16(ssReadKeyInHKCU(gstrSystemKeys(7), "ZoomPort", "100", False))
			mintZoomLand = Convert.ToInt16(ssReadKeyInHKCU(gstrSystemKeys(7), "ZoomLand", "85", False))

			mintConnectionTimeout = Convert.ToInt16(ssReadKeyInHKCU(gstrSystemKeys(0), "Timeout", "15", False))			'Needs to be read in minutes

			mstrMyRequisitionerName = ssReadKeyInHKCU(gstrSystemKeys(7), "My Trader Name", "", False)
			mintLastPersonalRequisitionRef = Convert.ToInt16(ssReadKeyInHKCU(gstrSystemKeys(7), "Next Requisition Ref", "1", False))

			mstrTemplatesFolder = ssReadKeyInHKCU(gstrSystemKeys(7), "Templates Folder", "", False)
			' The fallback folders are built from the My Documents path plus a trailing backslash,
			' which matches the values Reset assigns.
			mstrPrintOutputFolder = ssReadKeyInHKCU(gstrSystemKeys(7), "Output Folder Prints", ssFolderMyDocuments(True) & "P-Ex Prints\", False)
			mstrRequisitionOutputFolder = ssReadKeyInHKCU(gstrSystemKeys(7), "Output Folder Requisitions", ssFolderMyDocuments(True) & "P-Ex Requisitions\", False)
			mstrReportOutputFolder = ssReadKeyInHKCU(gstrSystemKeys(7), "Output Reports", ssFolderMyDocuments(True) & "P-Ex Reports\", False)

			mblnShowACinAccountCombos = Convert.ToBoolean(ssReadKeyInHKCU(gstrSystemKeys(7), "Show AC in Account Combos", "False", False))

			mstrMyLocation = ssReadKeyInHKCU(gstrSystemKeys(7), "My Location", "", False)
			mstrMySubLocation = ssReadKeyInHKCU(gstrSystemKeys(7), "My Sublocation", "", False)
		Catch excError As Exception
			Try
				' Each log line is prefixed with today's date as dd/MM/yy, for example 05/03/24.
				AddToFile(gstrErrorLogFile, Format(Date.Today, "dd/MM/yy") & ": Error in clsUserOptions.Retrieve: " & excError.Message)
			Catch excError2 As Exception
				' Reached only if writing the log fails too; the message box shows the original
				' load error, not the logging error.
				MessageBox.Show("Error in clsUserOptions.Retrieve: " & excError.Message)
			End Try
		End Try
	End Sub

	''' <summary>
	''' Has no error handling, so any failed write propagates to the caller and leaves later keys
	''' unwritten. Keys and groups mirror LoadFromRegistry one for one, so a save followed by a load
	''' returns the same values.
	''' </summary>
	Public Sub SaveToRegistry()
		ssWriteKeyInHKCU(gstrSystemKeys(7), "Excel Zoom Port", CStr(mintDefaultExcelZoomPort))
		ssWriteKeyInHKCU(gstrSystemKeys(7), "Excel Zoom Land", CStr(mintDefaultExcelZoomLand))

		ssWriteKeyInHKCU(gstrSystemKeys(7), "My Email", mstrMyEmailAddress)

		ssWriteKeyInHKCU(gstrSystemKeys(0), "Server", mstrServerName)
		ssWriteKeyInHKCU(gstrSystemKeys(0), "Database", mstrDatabaseName)
		ssWriteKeyInHKCU(gstrSystemKeys(0), "UserName", mstrUserName)
		ssWriteKeyInHKCU(gstrSystemKeys(0), "Existing User", mblnExistingUser.ToString)

		ssWriteKeyInHKCU(gstrSystemKeys(0), "AutoConnect", mblnAutoConnect.ToString)

		ssWriteKeyInHKCU(gstrSystemKeys(0), "Logon Caption", mstrLogonCaption)

		ssWriteKeyInHKCU(gstrSystemKeys(7), "NewWB", mstrNewWB)
		ssWriteKeyInHKCU(gstrSystemKeys(7), "ZoomPort", mintZoomPort.ToString)
		ssWriteKeyInHKCU(gstrSystemKeys(7), "ZoomLand", mintZoomLand.ToString)

		' CStr of a Short gives plain digits such as "15", which Convert.ToInt16 reads back.
		ssWriteKeyInHKCU(gstrSystemKeys(0), "Timeout", CStr(mintConnectionTimeout))		'Stored in Minutes

		ssWriteKeyInHKCU(gstrSystemKeys(7), "My Trader Name", mstrMyRequisitionerName)
		ssWriteKeyInHKCU(gstrSystemKeys(7), "Next Requisition Ref", CStr(mintLastPersonalRequisitionRef))

		ssWriteKeyInHKCU(gstrSystemKeys(7), "Templates Folder", mstrTemplatesFolder)

		ssWriteKeyInHKCU(gstrSystemKeys(7), "Output Folder Prints", mstrPrintOutputFolder)
		ssWriteKeyInHKCU(gstrSystemKeys(7), "Output Folder Requisitions", mstrRequisitionOutputFolder)
		ssWriteKeyInHKCU(gstrSystemKeys(7), "Output Reports", mstrReportOutputFolder)

		ssWriteKeyInHKCU(gstrSystemKeys(7), "Show AC in Account Combos", mblnShowACinAccountCombos.ToString)

		ssWriteKeyInHKCU(gstrSystemKeys(7), "My Location", mstrMyLocation)
		ssWriteKeyInHKCU(gstrSystemKeys(7), "My Sublocation", mstrMySubLocation)
	End Sub

	''' <summary>
	''' Writes only the requisition counter, so it can be saved right after it changes without
	''' rewriting every other setting.
	''' </summary>
	Public Sub SaveLastRef()
		ssWriteKeyInHKCU(gstrSystemKeys(7), "Next Requisition Ref", CStr(mintLastPersonalRequisitionRef))
	End Sub

	''' <summary>
	''' Order matters: Reset must run first so that SaveToRegistry persists the defaults rather than
	''' the current values.
	''' </summary>
	Public Sub Clear()
		Reset()
		SaveToRegistry()
	End Sub

	''' <summary>
	''' Private because it changes memory only; Clear is the public path that also persists the
	''' result.
	''' </summary>
	Private Sub Reset()
		mintDefaultExcelZoomPort = 100
		mintDefaultExcelZoomLand = 85
		mstrMyEmailAddress = ""
		mblnExistingUser = False
		mblnAutoConnect = False
		mstrServerName = ""
		mstrDatabaseName = ""
		mstrUserName = ""
		mblnExistingUser = False
		mblnAutoConnect = False
		mstrLogonCaption = "Enter your password"
		' NewWB defaults to "Y" here, while LoadFromRegistry falls back to "N" when it reads the
		' key.
		mstrNewWB = "Y"
		mintZoomPort = 100
		mintZoomLand = 85
		mintConnectionTimeout = 15
		mstrMyRequisitionerName = ""
		mintLastPersonalRequisitionRef = 1
		mstrTemplatesFolder = ""
		mstrPrintOutputFolder = ssFolderMyDocuments(True) & "P-Ex Prints\"
		mstrReportOutputFolder = ssFolderMyDocuments(True) & "P-Ex Reports\"
		mstrRequisitionOutputFolder = ssFolderMyDocuments(True) & "P-Ex Requisitions\"
		mblnShowACinAccountCombos = False
		mstrMyLocation = ""
		mstrMySubLocation = ""
	End Sub


#Region "Properties"

	''' <summary>
	''' Each property below only reads or writes its field; a change is lost unless SaveToRegistry
	''' runs before the next LoadFromRegistry.
	''' </summary>
	Public Property DefaultExcelZoomPort() As Integer
		Get
			Return mintDefaultExcelZoomPort
		End Get
		Set(ByVal Value As Integer)
			mintDefaultExcelZoomPort = Value
		End Set
	End Property

	Public Property DefaultExcelZoomLand() As Integer
		Get
			Return mintDefaultExcelZoomLand
		End Get
		Set(ByVal Value As Integer)
			mintDefaultExcelZoomLand = Value
		End Set
	End Property

	Public Property MyEmailAddress() As String
		Get
			Return mstrMyEmailAddress
		End Get
		Set(ByVal Value As String)
			mstrMyEmailAddress = Value
		End Set
	End Property


	Public Property ServerName() As String
		Get
			Return mstrServerName
		End Get
		Set(ByVal Value As String)
			mstrServerName = Value
		End Set
	End Property

	Public Property DatabaseName() As String
		Get
			Return mstrDatabaseName
		End Get
		Set(ByVal Value As String)
			mstrDatabaseName = Value
		End Set
	End Property


	Public Property UserName() As String
		Get
			Return mstrUserName
		End Get
		Set(ByVal Value As String)
			mstrUserName = Value
		End Set
	End Property


	Public Property ExistingUser() As Boolean
		Get
			Return mblnExistingUser
		End Get
		Set(ByVal Value As Boolean)
			mblnExistingUser = Value
		End Set
	End Property

	Public Property AutoConnect() As Boolean
		Get
			Return mblnAutoConnect
		End Get
		Set(ByVal Value As Boolean)
			mblnAutoConnect = Value
		End Set
	End Property


	Public Property LogonCaption() As String
		Get
			Return mstrLogonCaption
		End Get
		Set(ByVal Value As String)
			mstrLogonCaption = Value
		End Set
	End Property


	Public Property NewWB() As String
		Get
			Return mstrNewWB
		End Get
		Set(ByVal Value As String)
			mstrNewWB = Value
		End Set
	End Property

	Public Property ZoomPort() As Integer
		Get
			Return mintZoomPort
		End Get
		Set(ByVal Value As Integer)
			mintZoomPort = Value
		End Set
	End Property

	Public Property ZoomLand() As Integer
		Get
			Return mintZoomLand
		End Get
		Set(ByVal Value As Integer)
			mintZoomLand = Value
		End Set
	End Property


	''' <summary>
	''' The value is in minutes, matching what is written to the "Timeout" key.
	''' </summary>
	Public Property ConnectionTimeout() As Short
		Get
			Return mintConnectionTimeout
		End Get
		Set(ByVal Value As Short)
			mintConnectionTimeout = Value
		End Set
	End Property

	Public Property MyRequisitionerName() As String
		Get
			Return mstrMyRequisitionerName
		End Get
		Set(ByVal Value As String)
			mstrMyRequisitionerName = Value
		End Set
	End Property

	''' <summary>
	''' Typed Short so a value can't exceed what Convert.ToInt16 accepts on the next load.
	''' </summary>
	Public Property LastPersonalRequisitionRef() As Short
		Get
			Return mintLastPersonalRequisitionRef
		End Get
		Set(ByVal Value As Short)
			mintLastPersonalRequisitionRef = Value
		End Set
	End Property

	Public Property TemplatesFolder() As String
		Get
			Return mstrTemplatesFolder
		End Get
		Set(ByVal Value As String)
			mstrTemplatesFolder = Value
		End Set
	End Property

	''' <summary>
	''' No trailing backslash is added here, so a value set through this property is stored exactly
	''' as given.
	''' </summary>
	Public Property PrintOutputFolder() As String
		Get
			Return mstrPrintOutputFolder
		End Get
		Set(ByVal Value As String)
			mstrPrintOutputFolder = Value
		End Set
	End Property

	Public Property RequisitionOutputFolder() As String
		Get
			Return mstrRequisitionOutputFolder
		End Get
		Set(ByVal Value As String)
			mstrRequisitionOutputFolder = Value
		End Set
	End Property

	Public Property ReportOutputFolder() As String
		Get
			Return mstrReportOutputFolder
		End Get
		Set(ByVal Value As String)
			mstrReportOutputFolder = Value
		End Set
	End Property

	''' <summary>
	''' Round-trips through the "Show AC in Account Combos" key as "True" or "False".
	''' </summary>
	Public Property ShowACinAccountCombos() As Boolean
		Get
			Return mblnShowACinAccountCombos
		End Get
		Set(ByVal Value As Boolean)
			mblnShowACinAccountCombos = Value
		End Set
	End Property


	Public Property MyLocation() As String
		Get
			Return mstrMyLocation
		End Get
		Set(ByVal Value As String)
			mstrMyLocation = Value
		End Set
	End Property

	''' <summary>
	''' Stored as free text under "My Sublocation"; the class doesn't check it against MyLocation.
	''' </summary>
	Public Property MySubLocation() As String
		Get
			Return mstrMySubLocation
		End Get
		Set(ByVal Value As String)
			mstrMySubLocation = Value
		End Set
	End Property

#End Region

End Class
