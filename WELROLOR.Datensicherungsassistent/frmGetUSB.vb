''' <summary>
''' Waits for a removable drive to be plugged in and returns its root name. ShowDialog first calls
''' GetUSBPath to record the removable drives already present, then shows the form modally. The
''' timer started on Load polls GetUSBPath every 100 ms, and the first non-empty name closes the
''' form so ShowDialog returns it. marDrives keeps the previous snapshot between polls, and
''' mbWasHere marks that the baseline exists.
''' </summary>
Public Class frmGetUSB

    Private mstrUSBPath As String = ""
    Private marDrives As ArrayList
    Private mbWasHere As Boolean = False

    Private Sub frmGetUSB_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Timer1.Interval = 100
        Me.Timer1.Enabled = True

    End Sub

    Public Overloads Function ShowDialog(ByVal parent As _
       Windows.Forms.Form) As String
        ' This first call only takes the baseline, so drives already inserted are never reported.
        Me.GetUSBPath()
        Me.ShowDialog()
        Return Me.mstrUSBPath
    End Function

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.mstrUSBPath = Me.GetUSBPath()
        ' Length converts to Boolean, so any non-empty path ends the wait.
        If Me.mstrUSBPath.Length Then
            ' Closing the modal form ends ShowDialog, which then returns the path (Mono leaves the owner disabled when a modal form is only hidden).
            Me.Close()
        End If
    End Sub

    Private Function GetUSBPath() As String
        Static count As Integer
        count += 1
        Dim bRes As Boolean = True
        Dim bFoundNewDisk As Boolean = False

        Dim drv As System.IO.DriveInfo
        Dim strRes As String = ""

        Try

            Dim d As System.IO.DriveInfo
            Dim de As Object
            Dim arUSB As ArrayList

            For Each d In System.IO.DriveInfo.GetDrives()
                If arUSB Is Nothing Then arUSB = New ArrayList
                If d.DriveType = IO.DriveType.Removable Then
                    arUSB.Add(d)
                End If
            Next

            If Me.marDrives Is Nothing Then Me.marDrives = New ArrayList

            ' The first call only stores the snapshot at the end.
            If Me.mbWasHere Then
                If arUSB.Count > 0 Then
                    If Me.marDrives.Count Then
                        ' Example: previous {E:\}, now {E:\, F:\}; F:\ matches nothing, bRes ends
                        ' False and F:\ is returned; with several new drives the last wins.
                        For Each de In arUSB
                            For Each drv In Me.marDrives
                                If drv.Name = de.name Then
                                    bRes = True
                                    Exit For
                                End If
                                bRes = False
                            Next

                            If Not bRes Then
                                strRes = de.name
                            End If
                        Next
                        Me.marDrives = arUSB
                        Exit Try
                    Else
                        ' From an empty snapshot a drive counts only when exactly one is present.
                        If arUSB.Count = 1 Then
                            For Each de In arUSB
                                strRes = de.name
                            Next
                        End If
                        Me.marDrives = arUSB
                        Exit Try
                    End If
                End If
                ' With no removable drive the snapshot empties, so a reinserted drive is reported
                ' again.
                Me.marDrives = arUSB
                Exit Try
            End If
            Me.mbWasHere = True
            Me.marDrives = arUSB
        Catch
            ' Just wait for it
        Finally

        End Try
        ' Exceptions are swallowed, so this returns "" and the next tick retries.
        Return strRes
    End Function

End Class
