Imports System.IO

''' <summary>
''' Stand-in for the Windows CE device's notification queue, which cannot be had off the device.
''' Like the device's queue it outlives the program: it is kept in a plain text file, one line a
''' notification (handle, start time, application, separated by tabs), at the path in the
''' environment variable NOTIFY_QUEUE_FILE, or notify-queue.txt in the temp folder. A notification
''' whose time has come fires when the queue is next read: its application is started and the
''' notification is dropped from the queue.
''' </summary>
Public Class Notify

    Private Shared ReadOnly Property QueueFile() As String
        Get
            Dim file As String = Environment.GetEnvironmentVariable("NOTIFY_QUEUE_FILE")
            If String.IsNullOrEmpty(file) Then file = Path.Combine(Path.GetTempPath(), "notify-queue.txt")
            Return file
        End Get
    End Property

    Public Shared Sub RunAppAtTime(ByVal application As String, ByVal time As DateTime)
        Dim queue As List(Of UserNotification) = ReadQueue()
        Dim handle As Integer = 1
        For Each n As UserNotification In queue
            handle = Math.Max(handle, n.Handle + 1)
        Next
        queue.Add(New UserNotification(handle, application, time))
        WriteQueue(queue)
    End Sub

    Public Shared Function GetUserNotificationHandles() As Integer()
        Return ReadQueue().Select(Function(n) n.Handle).ToArray()
    End Function

    ''' <summary>
    ''' Nothing when no notification has that handle.
    ''' </summary>
    Public Shared Function GetUserNotification(ByVal handle As Integer) As UserNotification
        Return ReadQueue().Find(Function(n) n.Handle = handle)
    End Function

    Public Shared Function ClearUserNotification(ByVal handle As Integer) As Boolean
        Dim queue As List(Of UserNotification) = ReadQueue()
        Dim cleared As Boolean = queue.RemoveAll(Function(n) n.Handle = handle) > 0
        WriteQueue(queue)
        Return cleared
    End Function

    Private Shared Function ReadQueue() As List(Of UserNotification)
        Dim queue As New List(Of UserNotification)
        Dim due As New List(Of String)
        If Not System.IO.File.Exists(QueueFile) Then Return queue

        For Each line As String In System.IO.File.ReadAllLines(QueueFile)
            Dim fields() As String = line.Split(New Char() {ControlChars.Tab}, 3)
            If fields.Length < 3 Then Continue For
            Dim time As DateTime = DateTime.Parse(fields(1), Nothing, Globalization.DateTimeStyles.RoundtripKind)
            If time <= DateTime.Now Then
                due.Add(fields(2))
            Else
                queue.Add(New UserNotification(Integer.Parse(fields(0)), fields(2), time))
            End If
        Next

        If due.Count > 0 Then
            WriteQueue(queue)
            ' The device's paths use backslashes; Mono needs the program's own folder to find its
            ' native libraries.
            For Each application As String In due
                Process.Start(application.Replace("\"c, Path.DirectorySeparatorChar))
            Next
        End If
        Return queue
    End Function

    Private Shared Sub WriteQueue(ByVal queue As List(Of UserNotification))
        System.IO.File.WriteAllLines(QueueFile, queue.Select(Function(n) String.Join(ControlChars.Tab, _
            n.Handle.ToString(), n.UserNotificationTrigger.StartTime.ToString("o"), n.UserNotificationTrigger.Application)))
    End Sub

End Class

''' <summary>
''' One queued notification of the stand-in queue.
''' </summary>
Public Class UserNotification
    Friend ReadOnly Handle As Integer
    Public ReadOnly UserNotificationTrigger As UserNotificationTrigger

    Friend Sub New(ByVal handle As Integer, ByVal application As String, ByVal startTime As DateTime)
        Me.Handle = handle
        Me.UserNotificationTrigger = New UserNotificationTrigger(application, startTime)
    End Sub
End Class

''' <summary>
''' When a notification fires and which application it starts.
''' </summary>
Public Class UserNotificationTrigger
    Public ReadOnly Application As String
    Public ReadOnly StartTime As DateTime

    Friend Sub New(ByVal application As String, ByVal startTime As DateTime)
        Me.Application = application
        Me.StartTime = startTime
    End Sub
End Class
