''' <summary>
''' One update found by the Windows Update Agent; wraps the COM update object (IUpdate), late bound.
''' </summary>
Public Class Update

    Private ReadOnly moUpdate As Object

    Public Sub New(comIUpdate As Object)
        moUpdate = comIUpdate
    End Sub

    ''' <summary>The COM update object itself, to hand to the downloader and the installer.</summary>
    Public ReadOnly Property UpdateObject As Object
        Get
            Return moUpdate
        End Get
    End Property

    ''' <summary>Whether the update is to be downloaded and installed; set to False to leave it out.</summary>
    Public Property InstallUpdate As Boolean = True

    Public ReadOnly Property Title As String
        Get
            Return moUpdate.Title
        End Get
    End Property

    Public ReadOnly Property IsDownloaded As Boolean
        Get
            Return moUpdate.IsDownloaded
        End Get
    End Property

    Public ReadOnly Property EulaText As String
        Get
            Return If(moUpdate.EulaText, "")
        End Get
    End Property

    Public ReadOnly Property EulaAccepted As Boolean
        Get
            Return moUpdate.EulaAccepted
        End Get
    End Property

    Public Sub AcceptEula()
        moUpdate.AcceptEula()
    End Sub

End Class
