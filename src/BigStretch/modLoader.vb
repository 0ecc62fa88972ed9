Imports System.Threading
Imports System.Diagnostics
Namespace BigStretch
Module modLoader

    ''' <summary>
    ''' Kept at module level so the mutex lives as long as the process.
    ''' </summary>
    Dim MyMutex As Mutex 'needed for mutual exclusion so we dont run more than 1 version per user

    <STAThread()>
    Sub main()

        Dim bGrabbedMutex As Boolean
        MyMutex = New Mutex(True, "bigstretchbigstretch", bGrabbedMutex)
        ' Another copy owns the mutex. Of all processes with this name in this session, the one with
        ' the earliest start time (the older copy) is killed.
        If Not bGrabbedMutex Then
            'we didnt get the mutex. Check if this app is already running. If it
            'is find it and kill it
            Dim myOtherApps As Process() = Array.FindAll(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName), Function(p) p.SessionId = Process.GetCurrentProcess.SessionId)
            If myOtherApps.Length > 1 Then
                Dim myOtherApp As Process = myOtherApps(0)
                For Each myOtherAppFromArray As Process In myOtherApps
                    If myOtherApp Is Nothing Then
                        myOtherApp = myOtherAppFromArray
                    Else
                        If myOtherAppFromArray.StartTime < myOtherApp.StartTime Then
                            myOtherApp = myOtherAppFromArray
                        End If
                    End If
                Next
                myOtherApp.Kill()
            End If
        End If

        Application.EnableVisualStyles()
        Application.DoEvents()

        ' Blocks until the main form closes.
        Application.Run(New BigStretch)
    End Sub

End Module
End Namespace
