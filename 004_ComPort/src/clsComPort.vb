Imports System.IO.Ports
Imports System.Text
Imports System.Threading

''' <summary>
''' The main com port class
''' </summary>
''' <remarks>
''' </remarks>
Public Class clsComPort
	''' <summary>
	''' This list contains the com structure for every device, that is connected to the
	''' internal hub
	''' To this component you can register a motor that you can control.
	''' You can have up to four motors now and can register as well lamps that can be controld.
	''' Whatever the type of the device is the index of the list is the Hub-Port number
	''' The Id contains the chain id bits for every device class state. This is used for the
	''' receive loop
	''' </summary>
	Public Structure TmcStructure
		''' <summary>
		''' The type of this device
		''' </summary>
		Public DeviceType As clsComPort.TmcTypeEnum
		''' <summary>
		''' The index of the tmc device on the same type.
		''' A motor and a lamp can have the same index.
		''' </summary>
		Public DeviceIndex As Integer
		''' <summary>
		''' The lowest value to control the device
		''' </summary>
		Public ValMin As Integer
		''' <summary>
		''' The heigest value to control the device
		''' </summary>
		Public ValMax As Integer
		''' <summary>
		''' The current value of the device
		''' </summary>
		Public ValCurrent As Integer
		''' <summary>
		''' The acceleration for the motor
		''' </summary>
		Public ValAcceleration As Integer
		''' <summary>
		''' The speed of the tmc control
		''' </summary>
		Public ValSpeed As Integer
		''' <summary>
		''' The description of this device
		''' </summary>
		Public Description As String
		''' <summary>
		''' The internal ID for the loop structure
		''' </summary>
		Public Id As Integer
		''' <summary>
		''' Set to true after all L C D S S commands are send to the hardware
		''' </summary>
		Public IsInitialized As Boolean
		''' <summary>
		''' Init the NEW device structure
		''' </summary>
		''' <param name="Dev"></param>
		''' <param name="DevIndex"></param>
		''' <remarks></remarks>
		Public Sub New(ByVal Dev As clsComPort.TmcTypeEnum, ByVal DevIndex As Integer, ByVal NewListIndex As Integer)
			Me.DeviceIndex = DevIndex
			Me.DeviceType = Dev
			' Id is the number used in the [ID=] tags, so it must be unique among queued devices.
			Me.Id = NewListIndex
			Select Case Me.DeviceType
				Case TmcTypeEnum.Motor
					' A motor is controlled from 0 to 3200 and a lamp from 0 to 100.
					' TmcTypeEnum.None leaves all values at 0.
					Me.ValMin = 0
					Me.ValMax = 3200
					Me.ValCurrent = 0
				Case TmcTypeEnum.Lamp
					Me.ValMin = 0
					Me.ValMax = 100
					Me.ValCurrent = 0
			End Select
		End Sub
	End Structure
	''' <summary>
	''' Commands to request for every device on the list
	''' </summary>
	Public Enum DataRequestEnum As Integer
		''' <summary>
		''' Send a Q to every port and you get backy the version
		''' </summary>
		GetVersion = 0
		''' <summary>
		''' Send the STOP of ALL parameters 
		''' </summary>
		LockParameters
		''' <summary>
		''' Send a S command
		''' </summary>
		GetState
		''' <summary>
		''' Send a G#\r command
		''' using the ValCurrent
		''' </summary>
		SetCurrentValue
		SetAcceleration
		''' <summary>
		''' Send a T#V#\r command
		''' using the ValSpeed
		''' </summary>
		SetSpeed
		''' <summary>
		''' Request for a binary state
		''' </summary>
		GetBinaryState
	End Enum
	''' <summary>
	''' The current connection state.
	''' </summary>
	Public Enum ConnectionStateEnum As Integer
		Disabled = 0
		Connected = 1
		Disconnected = 2
		Connecting = 3
	End Enum
	''' <summary>
	''' A tmc control list can be a ...  
	''' </summary>
	Public Enum TmcTypeEnum As Integer
		None = 0
		''' <summary>
		''' A simple motor
		''' </summary>
		Motor = 1
		''' <summary>
		''' A lamp contoller
		''' </summary>
		Lamp = 2
	End Enum 'TmcTypeEnum
	Private m_Connect As Boolean
	''' <summary>
	''' the main ComPort object
	''' </summary>
	''' <remarks></remarks>
	Private m_Com As SerialPort
	''' <summary>
	''' Timer for the automatic search
	''' </summary>
	''' <remarks></remarks>
	Private WithEvents TimerReceiveSearch As New System.Windows.Forms.Timer
	''' <summary>
	''' Send commands for a device (a device can be a lamp or a motor)
	''' </summary>
	''' <remarks></remarks>
	Private WithEvents TimerSubmitValue As New System.Windows.Forms.Timer
	''' <summary>
	''' Holds the list of all ComPorts for the automatic search 
	''' </summary>
	''' <remarks></remarks>
	Private Coms As New List(Of SerialPort)
	''' <summary>
	''' If true the Search will search for the last Com-port first
	''' </summary>
	''' <remarks></remarks>
	Private SearchLastCom As Boolean
	''' <summary>
	''' Set for the last used comm port
	''' </summary>
	''' <remarks></remarks>
	Private LastGoodPort As String
	''' <summary>
	''' Set as long the timer for the search is running
	''' </summary>
	''' <remarks></remarks>
	Private m_IsSearching As Boolean
	''' <summary>
	''' Activ for indication for the current search
	''' </summary>
	''' <remarks></remarks>
	Private InCommingDataActive As Boolean
	''' <summary>
	''' The send buffer
	''' </summary>
	''' <remarks></remarks>
	Private m_Message As String = ""
	''' <summary>
	''' Guards the send buffer, which the UI, the receive handler and the send thread change
	''' </summary>
	''' <remarks></remarks>
	Private m_MessageLock As New Object
	''' <summary>
	''' The current Min value for a motor
	''' </summary>
	''' <remarks></remarks>
	Private m_ValMin As Integer
	''' <summary>
	''' the current Max value for a motor
	''' </summary>
	''' <remarks></remarks>
	Private m_ValMax As Integer
	''' <summary>
	''' The current Value for a motor
	''' </summary>
	''' <remarks></remarks>
	Private m_ValCurrent As Integer
	''' <summary>
	''' This code is state for the current connection
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Private m_Connection As ConnectionStateEnum
	Private m_PauseSend As DateTime = Now
	Public ExitActive As Boolean
	Public StartActive As Boolean = True
	Private ThreadSendData As Threading.Thread

	''' <summary>
	''' A Data String get send to the Com Port
	''' </summary>
	''' <param name="DataString"></param>
	''' <remarks></remarks>
	Public Event SendDataEvent(ByVal DataString As String)
	''' <summary>
	''' The current send buffer changed
	''' </summary>
	''' <param name="DataString"></param>
	''' <remarks></remarks>
	Public Event SendBufferDataEvent(ByVal DataString As String)
	''' <summary>
	''' A block of Data are received
	''' </summary>
	''' <param name="DataString"></param>
	''' <remarks></remarks>
	Public Event ReceiveData(ByVal DataString As String)
	''' <summary>
	''' The state of the current connection changed
	''' </summary>
	''' <param name="ConnectionState"></param>
	''' <remarks></remarks>
	Public Event ConnectionChanged(ByVal ConnectionState As ConnectionStateEnum)
	''' <summary>
	''' A Exception was thrown
	''' </summary>
	''' <param name="ex"></param>
	''' <remarks></remarks>
	Public Event ErrorEvent(ByVal ex As Exception)
	''' <summary>
	''' The current value of the device changed, an event is thrown
	''' </summary>
	Public Event TmcValCurrentChanged(ByVal Tmc As TmcStructure, ByVal NewValue As Integer)

	''' <summary>
	''' returns the current connection status
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property Connection() As ConnectionStateEnum
		Get
			Return m_Connection
		End Get
		Set(ByVal Value As ConnectionStateEnum)
			' PortName "COM0" marks that no port is held, so Connected is refused for it. While a
			' search runs, every state reads as Connecting. The event fires only on a real change.
			If m_Com.PortName = "COM0" And Value = ConnectionStateEnum.Connected Then Value = ConnectionStateEnum.Disconnected
			If m_IsSearching Then
				Value = ConnectionStateEnum.Connecting
			End If
			If m_Connection <> Value Then
				m_Connection = Value
				RaiseEvent ConnectionChanged(m_Connection)
			End If
		End Set
	End Property
	''' <summary>
	''' Add a request to the current Send buffer
	''' </summary>
	''' <param name="Tmc"></param>
	''' <param name="RequestIndex"></param>
	''' <remarks></remarks>
	Public Sub ComRequest(ByRef Tmc As TmcStructure,ByVal RequestIndex As DataRequestEnum)
		Dim ComString As String
		
		Select Case RequestIndex
			Case DataRequestEnum.GetVersion
				SendData("Q")
			Case DataRequestEnum.LockParameters
				' Example: Id 2, DeviceIndex 1 gives "[ID=2]T1P[PAUSE=80][/ID=2]". A lamp is
				' marked initialized without sending anything.
				Dim LoopCommand As String = "[ID={0:0}]T{1:0}P[PAUSE=80][/ID={0:0}]"
				Select Case Tmc.DeviceType
					Case TmcTypeEnum.Motor
						ComString = String.Format(LoopCommand, Tmc.Id, Tmc.DeviceIndex)
						SendData(ComString)
						Tmc.IsInitialized = True
					Case TmcTypeEnum.Lamp
						Tmc.IsInitialized = True
					Case Else
						'Do nothing
				End Select
			Case DataRequestEnum.SetAcceleration
				
			Case DataRequestEnum.SetSpeed
				' A lamp has no speed: a T command would reach the motor with the same index.
				If Tmc.DeviceType = TmcTypeEnum.Lamp Then Exit Select
				Dim LoopComnd As String = "[ID={0:0}]T{1:0}V{2:0}" & ControlChars.Cr & "[PAUSE=20][/ID={0:0}]"
				' Removes an older queued speed for this device, so only the newest waits to be
				' sent.
				RemoveExistingCommand(String.Format("[ID={0:0}]T{1:0}V", Tmc.Id, Tmc.DeviceIndex), String.Format("[/ID={0:0}]", Tmc.Id))
				SendData(String.Format(LoopComnd, Tmc.Id, Tmc.DeviceIndex, Tmc.ValSpeed))
			Case DataRequestEnum.GetState
				' No ID tag, so repeated state requests are never merged.
				SendData("S[PAUSE=100]")
			Case DataRequestEnum.GetBinaryState
				SendData("s[PAUSE=100]")
			Case DataRequestEnum.SetCurrentValue
				' Runs the setup once per connection. LockParameters sets IsInitialized, which is
				' written back through ByRef, and ClosePort clears it. The next SetCurrentValue
				' after a reconnect therefore queues, for a motor, speed 1 and the lock command
				' again before the value.
				If Not Tmc.IsInitialized Then
					'Init the device
					Tmc.ValSpeed = 1
					Tmc.ValAcceleration = 1
					ComRequest(Tmc, clsComPort.DataRequestEnum.SetAcceleration)
					ComRequest(Tmc, clsComPort.DataRequestEnum.SetSpeed)
					ComRequest(Tmc, clsComPort.DataRequestEnum.LockParameters)
				End If

				Select Case Tmc.DeviceType
					Case TmcTypeEnum.Motor
						' Example: Id 2, DeviceIndex 1, ValCurrent 1600 gives "[ID=2]T1G1600" & Cr
						' & "[PAUSE=20][/ID=2]".
						Dim LoopComnd As String = "[ID={0:0}]T{1:0}G{2:0}" & ControlChars.Cr & "[PAUSE=20][/ID={0:0}]"
						RemoveExistingCommand(String.Format("[ID={0:0}]T{1:0}G", Tmc.Id, Tmc.DeviceIndex), String.Format("[/ID={0:0}]", Tmc.Id))
						SendData(String.Format(LoopComnd, Tmc.Id, Tmc.DeviceIndex, Tmc.ValCurrent))
					Case TmcTypeEnum.Lamp
						' Index and value are joined with no separator. DeviceIndex 0 with
						' ValCurrent 50 gives "L050".
						Dim LoopComnd As String = "[ID={0:0}]L{1:0}{2:0}" & ControlChars.Cr & "[PAUSE=20][/ID={0:0}]"
						' The key is only the ID tag, so any queued block of this device is
						' dropped, not only lamp values.
						RemoveExistingCommand(String.Format("[ID={0:0}]", Tmc.Id), String.Format("[/ID={0:0}]", Tmc.Id))
						SendData(String.Format(LoopComnd, Tmc.Id, Tmc.DeviceIndex, Tmc.ValCurrent))
					Case Else
						'Do nothing
				End Select
		End Select
	End Sub
	''' <summary>
	''' Remove a existing command from the buffer
	''' </summary>
	''' <param name="StartKey"></param>
	''' <param name="EndKey"></param>
	''' <remarks></remarks>
	Private Sub RemoveExistingCommand(ByVal StartKey As String, ByVal EndKey As String)
		SyncLock m_MessageLock
			If m_Message Is Nothing Then m_Message = ""
			Do
				Dim idx As Integer = m_Message.LastIndexOf(StartKey)
				' Keeps only the newest queued copy of a command: the last match at StartKey is left
				' alone, and each earlier match is cut out up to its first EndKey. A match at position
				' 0 with nothing before it ends the loop. Called before SendData appends, so at most
				' the kept copy plus the new one are queued for that device.
				If idx < 1 Then Exit Do
				idx = m_Message.LastIndexOf(StartKey, idx - 1)
				If idx < 0 Then Exit Do
				Dim MaxIdx = m_Message.IndexOf(EndKey, idx)
				If MaxIdx < idx Then Exit Do
				m_Message = m_Message.Remove(idx, MaxIdx - idx + EndKey.Length)
			Loop
		End SyncLock
	End Sub
	''' <summary>
	''' Removes a command from the Message buffer
	''' </summary>
	''' <param name="StartKey"></param>
	''' <param name="EndKey"></param>
	''' <remarks></remarks>
	Private Sub RemoveExistingCommand_Old(ByVal StartKey As String, ByVal EndKey As String)
		If m_Message Is Nothing Then m_Message = ""
		Dim idx As Integer = m_Message.IndexOf(StartKey)
		If idx < 0 Then Exit Sub
		Dim MaxIdx = m_Message.IndexOf(EndKey, idx)
		If MaxIdx < idx Then Exit Sub
		m_Message = m_Message.Remove(idx, MaxIdx - idx + EndKey.Length)
	End Sub
	''' <summary>
	''' Test if the Text is numeric in the range of Min to Max
	''' if IsNummeric is false
	'''    Return value is unchanged and Function = false
	''' if Text not between min and max
	'''    Return value is at Min or Max
	'''    Function result is true
	''' if it value in min/max range
	'''    return value is changed to the value
	'''    function return is true
	''' </summary>
	''' <param name="Text">A string that could contain a numeric value</param>
	''' <param name="Min"></param>
	''' <param name="Max"></param>
	''' <param name="Result">a interger value in min/max range</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function myTrimValue(ByVal Text As String, ByVal Min As Integer, ByVal Max As Integer, ByRef Result As Integer) As Boolean

		' Result is left unchanged whenever False is returned.
		If String.IsNullOrEmpty(Text) Then Return False
		If Not IsNumeric(Text) Then Return False
		Dim Value As Integer
		Try
			' IsNumeric accepts "12.7", but Convert.ToInt32 on a string rejects it, so that case
			' returns False. A number out of range is clamped: "5000" with 0..3200 gives 3200 and
			' True.
			Value = System.Convert.ToInt32(Text)
		Catch ex As Exception
			Return False
		End Try
		If Value < Min Then Value = Min
		If Value > Max Then Value = Max
		Result = Value
		Return True
	End Function
	''' <summary>
	''' Extract a Value from a Text
	''' </summary>
	''' <param name="Text">a com of Keyword=Value like a List of CoomandPk</param>
	''' <param name="KeyWord">the keyword in the Text, that value must be extracted</param>
	''' <param name="Min"></param>
	''' <param name="Max"></param>
	''' <param name="Result"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function myTrimValue(ByVal Text As String, _
			ByVal KeyWord As String, _
			ByVal Min As Integer, ByVal Max As Integer, ByRef Result As Integer) As Boolean
		'Exit if Text does not contains a seperator
		'The value must be the last one in the line
		If Not Text.Contains(";") Then Return False
		'Find the latest KeyWord
		Dim idx As Integer = Text.LastIndexOf(KeyWord + "=")
		'No keyword, no value, exit
		If idx < 0 Then Return False
		'Find the next separator after Keyword+"="+theNumeric Value
		Dim MaxIdx As Integer = Text.IndexOf(";", idx)
		' idx now points to the first character of the value. For "A=5;B=7;" with KeyWord "B" the
		' text read is "7". If no ";" follows the last keyword, the function returns False.
		idx += KeyWord.Length + "=".Length
		'Exit if no separator found after the Value or no OK
		If MaxIdx < idx Then Return False
		Return myTrimValue(Text.Substring(idx, MaxIdx - idx), Min, Max, Result)

	End Function

	''' <summary>
	''' Add a text to the send buffer and start the send thread if needed
	''' </summary>
	''' <param name="Text"></param>
	''' <remarks></remarks>
	Public Sub SendData(ByVal Text As String)
		' StartActive stays True until the constructor ends, so no thread starts during
		' construction. Text is appended even when no thread is started, and it waits in the
		' buffer until one runs.
		If Not ExitActive And Not StartActive Then
			If ThreadSendData Is Nothing OrElse Not ThreadSendData.IsAlive Then
				ThreadSendData = New Threading.Thread(AddressOf ThreadingSendData)
				ThreadSendData.Priority = Threading.ThreadPriority.AboveNormal
				ThreadSendData.Start()
			End If
		End If
		SyncLock m_MessageLock
			m_Message &= Text
		End SyncLock
		RaiseEvent SendDataEvent(Text)
	End Sub

	''' <summary>
	''' Settings for the current Com Port
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property ComPort() As SerialPort
		Get
			Return Me.m_Com
		End Get
	End Property
	
	''' <summary>
	''' The connection to the com port is TRUE if a devie was found at a port
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property Connect() As Boolean
		Get
			Return m_Connect
		End Get
		Set(ByVal NewValue As Boolean)
			Const NewState As Boolean = True
			' Setting True always starts a new search, beginning with the last good port. Setting
			' False closes the port.
			If m_Connect = NewValue Then Exit Property
			If NewValue = False Then GoTo Closed
			If NewValue = NewState Then GoTo Open
			Exit Property

Open:
			SearchLastCom = True
			SearchDevice()

			Exit Property
Closed:
			ClosePort()
		End Set
	End Property
	Private Function DefaultPort() As SerialPort
		Dim LocCom As SerialPort
		' The name is only a start value, and ConnectTo or CheckIfDeviceIsOk replace it. The
		' settings are 19200 baud, 8N1.
		LocCom = New SerialPort("COM1", 19200, Parity.None, 8, StopBits.One)
		' DataReceived fires as soon as one byte is waiting: 1 is the default ReceivedBytesThreshold,
		' which is not set here because Mono's setter throws NotImplementedException.
		Return LocCom
	End Function
	''' <summary>
	''' close the port
	''' </summary>
	''' <remarks></remarks>
	Private Sub ClosePort()
		Dim ListIndex As Integer
		Dim ListPort As TmcStructure
		Try
			If m_Com.IsOpen Then m_Com.Close()
			' "COM0" is the marker for no port that Connection and the search timer test.
			m_Com.PortName = "COM0"
		Catch ex As Exception
		End Try
		If Not m_Connect = m_Com.IsOpen Then
			Try
				m_Connect = m_Com.IsOpen
				Connection = ConnectionStateEnum.Disconnected
			Catch ex As Exception
				ex = New Exception("Error in clsComPort:ClosePort: " & ex.Message, ex.InnerException)
				RaiseEvent ErrorEvent(ex)
			End Try
		Else
			Connection = ConnectionStateEnum.Disconnected
		End If
		Try
			' A failed write closes the port from the send thread itself, which then ends on its own.
			If ThreadSendData IsNot Nothing AndAlso ThreadSendData IsNot Thread.CurrentThread Then ThreadSendData.Abort()
			ThreadSendData = Nothing
		Catch ex As Exception
			'No Meaning
		End Try
		For ListIndex = 0 To Tmcs.Count - 1
			ListPort = Tmcs(ListIndex)
			' The structures are copied out of the list, changed and stored back, because they are
			' value types.
			ListPort.IsInitialized = False
			Tmcs(ListIndex) = ListPort
		Next

	End Sub

	''' <summary>
	''' Checks all Coms to be in a USB_I2C_ port
	''' </summary>
	''' <remarks></remarks>
	Private Sub SearchDevice()
		' Set before ClosePort so the Disconnected state raised there is reported as Connecting.
		m_IsSearching = True
		ClosePort()
		'The searchdevice checks all availibale Coms

		Coms.Clear()
		' Without a remembered port, the quick try of the last port is skipped and every port is
		' scanned.
		If SearchLastCom And String.IsNullOrEmpty(LastGoodPort) Then
			SearchLastCom = False
		End If

		If SearchLastCom Then
			Coms.Add(DefaultPort)
			AddHandler Coms(0).DataReceived, AddressOf ComReceived
			' Each candidate gets its own SerialPort that writes "Q". Replies arrive in
			' ComReceived, which sends them to CheckIfDeviceIsOk while the state is not Connected.
			ConnectTo(Coms(0), LastGoodPort)
		Else
			Dim Ports As String()
			Dim PortName As String
			Dim ListIndex As Integer

			Ports = System.IO.Ports.SerialPort.GetPortNames
			'Check all ports
			For Each PortName In Ports
				Coms.Add(DefaultPort)
				ListIndex = Coms.Count - 1
				AddHandler Coms(ListIndex).DataReceived, AddressOf ComReceived
				ConnectTo(Coms(ListIndex), PortName)
			Next
		End If
		' Turning the timer off and on restarts the 2000 ms window in which candidates may answer.
		TimerReceiveSearch.Enabled = False
		TimerReceiveSearch.Enabled = True
	End Sub
	''' <summary>
	''' All received data leads to this event
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub ComReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs)
		' DataReceived is raised on a thread other than the UI thread. The flag lets the search
		' timer wait while a reply is being handled.
		InCommingDataActive = True
		Dim SenderPort As SerialPort = CType(sender, SerialPort)
		If Connection = ConnectionStateEnum.Connected Then
			GetReceiveData(SenderPort)
		Else
			CheckIfDeviceIsOk(SenderPort)
		End If
		InCommingDataActive = False
	End Sub
	''' <summary>
	''' Receives the data if connection is connected
	''' </summary>
	''' <param name="Com"></param>
	''' <remarks></remarks>
	Private Sub GetReceiveData(ByRef Com As SerialPort)
		Dim Wort As String = ""
		Try
			If Com.BytesToRead > 0 Then
				' ReadExisting returns what has arrived so far, so one reply may be split over
				' several events.
				Wort = Com.ReadExisting
				ExtractData(Wort)
				RaiseEvent ReceiveData(Wort)
			End If
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Extract the content of Wort to all devices
	''' </summary>
	''' <param name="Wort"></param>
	''' <remarks></remarks>
	Private Sub ExtractData(ByVal Wort As String)
		Dim ListIndex As Integer
		For ListIndex = 0 To Tmcs.Count - 1
			Dim ListPort As TmcStructure = Tmcs(ListIndex)
			If ListPort.DeviceIndex = -1 Then Exit For

		
		Next
	End Sub
	''' <summary>
	''' If a USB_I2C_ is found, do coneect and break the search routine
	''' </summary>
	''' <param name="Com"></param>
	''' <remarks></remarks>
	Private Sub CheckIfDeviceIsOk(ByRef Com As SerialPort)
		Dim Wort As String = ""
		Dim IsOk As Boolean
		IsOk = False

		Try
			If Com.BytesToRead > 0 Then
				Wort = Com.ReadExisting
				Try
					RaiseEvent ReceiveData(Wort)
				Catch ex As Exception
				End Try

				'Only react on USB_I2C_
				If Wort.Contains(("USB_I2C_")) Then
					IsOk = True
				End If
			End If
		Catch ex As Exception
		End Try
		If IsOk Then
			Try
				' The probe port must release the device before m_Com can open the same port name.
				' Both come from DefaultPort, so the baud rate already matches.
				Com.Close()
				If m_Com.IsOpen Then m_Com.Close()
				m_Com.PortName = Com.PortName
				m_Com.DataBits = Com.DataBits
				m_Com.StopBits = Com.StopBits
				m_Com.Parity = Com.Parity
				m_Com.Handshake = Com.Handshake
				m_Com.ReceivedBytesThreshold = Com.ReceivedBytesThreshold
				' Commands queued before the connection are dropped here.
				SyncLock m_MessageLock
					m_Message = ""
				End SyncLock
				' Once Connected, this handler reads through GetReceiveData instead of the search
				' path. It is attached once, however often the port is connected.
				RemoveHandler m_Com.DataReceived, AddressOf ComReceived
				AddHandler m_Com.DataReceived, AddressOf ComReceived
				m_Com.Open()
				LastGoodPort = m_Com.PortName
			Catch ex As Exception
				RaiseEvent ErrorEvent(ex)
			End Try
			m_Connect = m_Com.IsOpen
			If m_Connect Then
				Connection = ConnectionStateEnum.Connected
			Else
				Connection = ConnectionStateEnum.Disconnected
			End If
		End If


	End Sub
	''' <summary>
	''' Test for a Connection to the given ComPort, data are send so that something is returned.
	''' </summary>
	''' <param name="Com"></param>
	''' <param name="ComName"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function ConnectTo(ByRef Com As SerialPort, ByVal ComName As String) As Boolean
		' Each step runs only if all earlier steps worked, and only the first exception is
		' reported.
		Dim ex As Exception = Nothing
		Try
			If Com.IsOpen Then Com.Close()
		Catch ex2 As Exception
			If ex Is Nothing Then ex = ex2
		End Try
		If ex Is Nothing Then
			Try
				Com.PortName = ComName
			Catch ex2 As Exception
				If ex Is Nothing Then ex = ex2
			End Try
		End If
		If ex Is Nothing Then
			Try
				Com.Open()
			Catch ex2 As Exception
				If ex Is Nothing Then ex = ex2
			End Try
		End If
		If ex Is Nothing Then
			Try
				' "Q" asks for the version, so a working adapter answers within the search window.
				Com.Write("Q")
			Catch ex2 As Exception
				If ex Is Nothing Then ex = ex2
			End Try
		End If
		If ex IsNot Nothing Then
			RaiseEvent ErrorEvent(ex)
		End If
		
		
	End Function
	
	''' <summary>
	''' Init the com port object
	''' </summary>
	''' <remarks></remarks>
	Public Sub New()
		' StartActive is cleared last, so SendData may start the send thread only after the port
		' and timers exist.
		m_Com = DefaultPort()
		TimerReceiveSearch.Interval = 2000
		TimerSubmitValue.Interval = 100
		StartActive = False
	End Sub
	Private Sub TimerReceiveSearch_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerReceiveSearch.Tick
		' A receive handler is still running, so closing the probe ports now would pull them from
		' under it. The next tick tries again.
		If InCommingDataActive Then Exit Sub
		TimerReceiveSearch.Enabled = False
		'Cancel al Coms
		Do While Coms.Count >= 1
			RemoveHandler Coms(0).DataReceived, AddressOf ComReceived
			Try
				If Coms(0).IsOpen Then Coms(0).Close()
			Catch ex As Exception
			End Try
			Coms.RemoveAt(0)
		Loop
		' The last good port did not answer, because m_Com still carries "COM0". The search falls
		' back to scanning all ports.
		If SearchLastCom Then
			If m_Com.PortName.Length = 0 OrElse m_Com.PortName = "COM0" Then
				SearchLastCom = False
				SearchDevice()
				' The full scan now runs with its own window, and its tick reports the state.
				Exit Sub
			End If
		End If

		m_IsSearching = False
		If Not m_Com.PortName = "COM0" Then
			If m_Com.IsOpen Then
				Connection = ConnectionStateEnum.Connected
			Else
				Connection = ConnectionStateEnum.Disconnected
			End If
		Else
			Connection = ConnectionStateEnum.Disabled
		End If
	End Sub

	''' <summary>
	''' Sends the content of sendbuffer to the com
	''' </summary>
	''' <remarks></remarks>
	Private Sub ThreadingSendData()
		Dim Block As String
		Dim Pause As Integer
		Dim idx2 As Integer
		Dim BufferChanged As Boolean
		Dim Wort As String
		' This thread raises SendBufferDataEvent, so Windows Forms handlers must marshal to the UI
		' thread.
		RaiseEvent SendBufferDataEvent(m_Message)
		Do
			If ExitActive Then Exit Sub
			If m_Message.Length > 0 Then
				BufferChanged = True
				' The buffer is sent one character per write with 10 ms between them. Bracket
				' blocks are never written: "[PAUSE=n]" waits n ms, and the ID tags only mark
				' where a device command starts and ends. For "[ID=2]T1V1" & Cr &
				' "[PAUSE=20][/ID=2]" the port gets T,1,V,1,Cr, then a 20 ms pause.
				' The buffer is trimmed under its lock (released while a pause waits), so nothing
				' queued meanwhile is lost; a connect may have emptied it since the test above.
				SyncLock m_MessageLock
					If m_Message.Length = 0 Then Continue Do
					Wort = m_Message.Substring(0, 1)
					'Remove the [xxxx=yyy] block
					If Wort = "[" AndAlso m_Message.Contains("]") Then
						idx2 = m_Message.IndexOf("]")
						Block = m_Message.Substring(0, idx2 + 1)
						m_Message = m_Message.Substring(idx2 + 1)
						If Block.StartsWith("[PAUSE=") Then
							Block = Block.Substring("[PAUSE=".Length)
							Pause = System.Convert.ToInt32(Block.Substring(0, Block.Length - 1))
							Monitor.Wait(m_MessageLock, Pause)
							Continue Do
						ElseIf Block.StartsWith("[ID=") Then
							'Must be destroyed
							Continue Do
						ElseIf Block.StartsWith("[/ID=") Then
							Continue Do
						End If
					End If
					m_Message = m_Message.Substring(1)
				End SyncLock
				If m_Com.IsOpen Then
					Try
						m_Com.Write(Wort)
					Catch ex As Exception
						Me.Connect = False
						Me.Connection = ConnectionStateEnum.Disabled
						Exit Do
					End Try
				End If
				RaiseEvent SendBufferDataEvent(m_Message)
				Threading.Thread.Sleep(10)
			Else
				If BufferChanged Then
					BufferChanged = False
					RaiseEvent SendBufferDataEvent(m_Message)
				End If
				System.Threading.Thread.Sleep(100)
			End If
		Loop

	End Sub
	Private Sub TimerSubmitValue_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerSubmitValue.Tick
		Dim ListIndex As Integer
		TimerSubmitValue.Enabled = False
		For ListIndex = 0 To Tmcs.Count - 1
			If Tmcs(ListIndex).Id = -1 Then Exit For
		Next
		Select Case Tmcs(ListIndex).DeviceType
			Case TmcTypeEnum.Motor, TmcTypeEnum.Lamp
				' VB passes the list item ByRef through a temporary and writes it back, so
				' IsInitialized set inside ComRequest reaches Tmcs.
				ComRequest(Tmcs(ListIndex), DataRequestEnum.SetCurrentValue)
		End Select
	End Sub
	''' <summary>
	''' Holds the current status
	''' </summary>
	''' <remarks></remarks>
	Public Tmcs As New List(Of TmcStructure)
	
End Class
