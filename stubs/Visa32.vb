' Stand-in for the VISA instrument library (visa32), which is not on this machine and whose bench
' instruments are devices. It keeps the members LT51View calls. *IDN? is answered with an identity
' naming the resource; every other query is answered with the next line of the readings file
' (visa-readings.txt in the working folder), which the person running the program writes; a file
' written anew is read from its first line.
Public Module Visa32
    Public Const ReadingsFile As String = "visa-readings.txt"

    Private ReadOnly Resources As New Dictionary(Of Integer, String)
    Private ReadOnly LastCommand As New Dictionary(Of Integer, String)
    Private NextSession As Integer = 1
    Private ReadingsTaken As Integer
    Private ReadingsWritten As Date

    Public Function viOpenDefaultRM(ByRef sesn As Integer) As Integer
        sesn = NewSession("RM")
        Return 0
    End Function

    Public Function viOpen(ByVal sesn As Integer, ByVal rsrcName As String, ByVal accessMode As Integer, ByVal openTimeout As Integer, ByRef vi As Integer) As Integer
        vi = NewSession(rsrcName)
        Return 0
    End Function

    Public Function viVPrintf(ByVal vi As Integer, ByVal writeFmt As String, ByVal params As Integer) As Integer
        LastCommand(vi) = writeFmt.Trim()
        Return 0
    End Function

    Public Function viVScanf(ByVal vi As Integer, ByVal readFmt As String, ByRef params As String) As Integer
        Dim Sent As String = ""
        LastCommand.TryGetValue(vi, Sent)
        If String.Equals(Sent, "*IDN?", StringComparison.OrdinalIgnoreCase) Then
            params = "VISA stand-in," & Resources(vi)
            Return 0
        End If
        Dim Readings As String() = If(IO.File.Exists(ReadingsFile), IO.File.ReadAllLines(ReadingsFile), New String() {})
        ' A file written anew is read from its first line.
        If IO.File.GetLastWriteTimeUtc(ReadingsFile) <> ReadingsWritten Then
            ReadingsWritten = IO.File.GetLastWriteTimeUtc(ReadingsFile)
            ReadingsTaken = 0
        End If
        If ReadingsTaken >= Readings.Length Then
            Throw New Exception("VISA: no reading left in " & ReadingsFile & " for " & Sent)
        End If
        params = Readings(ReadingsTaken)
        ReadingsTaken += 1
        Return 0
    End Function

    Private Function NewSession(ByVal Resource As String) As Integer
        Dim Session As Integer = NextSession
        NextSession += 1
        Resources(Session) = Resource
        Return Session
    End Function
End Module
