' Stand-in part: the serial line of the B310 controller, GSE scale and probe hardware. It holds the
' far end of a socat pty pair open as plain file streams; a reader thread queues the bytes that the
' program's clsRS232 sends, so each device can read them with a timeout.
Imports System.IO
Imports System.Threading
Imports System.Collections.Concurrent

Friend Class SimPort
    Private mInStream As FileStream
    Private mOutStream As FileStream
    Private mRxQueue As New BlockingCollection(Of Byte)
    Private mReadThrd As Thread

    Public Sub New(ByVal DevicePath As String)
        mInStream = New FileStream(DevicePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        mOutStream = New FileStream(DevicePath, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        mReadThrd = New Thread(AddressOf ReadThread)
        mReadThrd.IsBackground = True
        mReadThrd.Start()
    End Sub

    ''' <summary>
    ''' Next received byte, or -1 when none arrives within TimeoutMs (-1 waits for ever).
    ''' </summary>
    Public Function ReadByte(ByVal TimeoutMs As Integer) As Integer
        Dim bValue As Byte
        If mRxQueue.TryTake(bValue, TimeoutMs) Then Return bValue
        Return -1
    End Function

    ''' <summary>
    ''' Drops input until the line has been quiet for QuietMs; used to get back in step after a bad frame.
    ''' </summary>
    Public Sub Drain(ByVal QuietMs As Integer)
        Do While ReadByte(QuietMs) >= 0
        Loop
    End Sub

    Public Sub Write(ByVal Data() As Byte)
        mOutStream.Write(Data, 0, Data.Length)
        mOutStream.Flush()
    End Sub

    Private Sub ReadThread()
        Dim baBuff(255) As Byte
        Dim iCnt As Integer
        Do
            Try
                iCnt = mInStream.Read(baBuff, 0, baBuff.Length)
            Catch ex As IOException
                iCnt = 0
            End Try
            If iCnt <= 0 Then Thread.Sleep(20)
            For i As Integer = 0 To iCnt - 1
                mRxQueue.Add(baBuff(i))
            Next
        Loop
    End Sub
End Class
