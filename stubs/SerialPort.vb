' Stand-in for System.IO.Ports.SerialPort, compiled in only when the build is not on Windows: Mono's
' cannot open a pseudo-terminal, cannot set ReceivedBytesThreshold and never raises DataReceived.
' Declared in System.IO.Ports, it takes the place of System.dll's class. It keeps only the members
' LT51View calls and does real byte I/O on the port file named PortName (COMn in the working
' folder, such as the link socat makes), raising DataReceived once ReceivedBytesThreshold bytes wait.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Threading

Namespace Global.System.IO.Ports

    Public Class SerialPort
        Inherits Component

        Private Const O_RDWR As Integer = 2
        Private Const O_NOCTTY As Integer = &H100
        Private Const O_NONBLOCK As Integer = &H800

        <DllImport("libc", SetLastError:=True)> Private Shared Function open(ByVal path As String, ByVal flags As Integer) As Integer
        End Function
        <DllImport("libc", SetLastError:=True)> Private Shared Function read(ByVal fd As Integer, ByVal buf As Byte(), ByVal count As IntPtr) As IntPtr
        End Function
        <DllImport("libc", SetLastError:=True)> Private Shared Function write(ByVal fd As Integer, ByVal buf As Byte(), ByVal count As IntPtr) As IntPtr
        End Function
        <DllImport("libc")> Private Shared Function close(ByVal fd As Integer) As Integer
        End Function

        Public Event DataReceived As SerialDataReceivedEventHandler

        ''' <summary>
        ''' These line settings are only stored and never applied to the port file, so the speed,
        ''' framing and handshake are whatever the terminal already has, unlike .NET, which sets
        ''' them on the device when the port opens.
        ''' </summary>
        Public Property BaudRate As Integer = 9600
        Public Property DataBits As Integer = 8
        Public Property Parity As Parity = Parity.None
        Public Property StopBits As StopBits = StopBits.One
        Public Property Handshake As Handshake = Handshake.None
        Public Property PortName As String = "COM1"
        Public Property RtsEnable As Boolean
        Public Property DtrEnable As Boolean

        Private Threshold As Integer = 1
        Private Descriptor As Integer = -1
        Private Reader As Thread
        Private ReadOnly Received As New List(Of Byte)
        Private NewBytes As Boolean

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Shared Function GetPortNames() As String()
            Return Directory.GetFiles(".", "COM*").Select(Function(f) Path.GetFileName(f)).
                Where(Function(n) Text.RegularExpressions.Regex.IsMatch(n, "^COM[0-9]+$")).OrderBy(Function(n) n).ToArray()
        End Function

        Public Property ReceivedBytesThreshold As Integer
            Get
                Return Threshold
            End Get
            Set(ByVal value As Integer)
                If value <= 0 Then Throw New ArgumentOutOfRangeException("ReceivedBytesThreshold", "Positive number required.")
                Threshold = value
            End Set
        End Property

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return Descriptor >= 0
            End Get
        End Property

        Public Sub Open()
            If IsOpen Then Throw New InvalidOperationException("The port is already open.")
            If Not File.Exists(PortName) Then Throw New IOException("The port '" & PortName & "' does not exist.")
            Dim fd As Integer = open(PortName, O_RDWR Or O_NOCTTY Or O_NONBLOCK)
            If fd < 0 Then Throw New IOException("The port '" & PortName & "' could not be opened (errno " & Marshal.GetLastWin32Error() & ").")
            SyncLock Received
                Received.Clear()
                NewBytes = False
            End SyncLock
            Descriptor = fd
            Reader = New Thread(AddressOf ReadLoop) With {.IsBackground = True}
            Reader.Start(fd)
        End Sub

        Public Sub Close()
            If Not IsOpen Then Exit Sub
            Dim fd As Integer = Descriptor
            Descriptor = -1
            If Reader IsNot Nothing AndAlso Thread.CurrentThread IsNot Reader Then Reader.Join()
            close(fd)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Close()
            MyBase.Dispose(disposing)
        End Sub

        Public ReadOnly Property BytesToRead As Integer
            Get
                CheckOpen()
                Pump(Descriptor)
                SyncLock Received
                    Return Received.Count
                End SyncLock
            End Get
        End Property

        ''' <summary>Writes go straight to the port file, so nothing ever waits to be written.</summary>
        Public ReadOnly Property BytesToWrite As Integer
            Get
                Return 0
            End Get
        End Property

        Public Sub DiscardInBuffer()
            CheckOpen()
            Pump(Descriptor)
            SyncLock Received
                Received.Clear()
                NewBytes = False
            End SyncLock
        End Sub

        Public Function Read(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer) As Integer
            CheckOpen()
            If count = 0 Then Return 0
            Do
                Pump(Descriptor)
                SyncLock Received
                    If Received.Count > 0 Then
                        Dim n As Integer = Math.Min(count, Received.Count)
                        Received.CopyTo(0, buffer, offset, n)
                        Received.RemoveRange(0, n)
                        Return n
                    End If
                End SyncLock
                Thread.Sleep(2)
            Loop
        End Function

        Public Sub Write(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
            CheckOpen()
            Dim Pending As Byte() = New Byte(count - 1) {}
            Array.Copy(buffer, offset, Pending, 0, count)
            Dim Sent As Integer = 0
            While Sent < count
                Dim Chunk As Byte() = New Byte(count - Sent - 1) {}
                Array.Copy(Pending, Sent, Chunk, 0, Chunk.Length)
                Dim n As Integer = write(Descriptor, Chunk, New IntPtr(Chunk.Length)).ToInt32()
                If n > 0 Then
                    Sent += n
                ElseIf Marshal.GetLastWin32Error() = 11 Then ' EAGAIN: the terminal's buffer is full
                    Thread.Sleep(2)
                Else
                    Throw New IOException("Write to '" & PortName & "' failed (errno " & Marshal.GetLastWin32Error() & ").")
                End If
            End While
        End Sub

        Private Sub CheckOpen()
            If Not IsOpen Then Throw New InvalidOperationException("The port is closed.")
        End Sub

        ''' <summary>Moves every byte the port file holds into the receive buffer.</summary>
        Private Sub Pump(ByVal fd As Integer)
            Dim Chunk As Byte() = New Byte(4095) {}
            SyncLock Received
                Do
                    Dim n As Integer = read(fd, Chunk, New IntPtr(Chunk.Length)).ToInt32()
                    If n <= 0 Then Exit Do
                    Received.AddRange(Chunk.Take(n))
                    NewBytes = True
                Loop
            End SyncLock
        End Sub

        Private Sub ReadLoop(ByVal state As Object)
            Dim fd As Integer = CInt(state)
            While Descriptor = fd
                Pump(fd)
                Dim Raise As Boolean
                SyncLock Received
                    Raise = NewBytes AndAlso Received.Count >= Threshold
                    If Raise Then NewBytes = False
                End SyncLock
                If Raise Then
                    ' The event arguments are passed as Nothing in this stub, unlike .NET, which
                    ' passes a SerialDataReceivedEventArgs whose EventType a handler can read.
                    RaiseEvent DataReceived(Me, Nothing)
                Else
                    Thread.Sleep(2)
                End If
            End While
        End Sub
    End Class

End Namespace
