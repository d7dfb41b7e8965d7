' Holds one shared settings instance, built on the first read of Value behind a lock so that
' concurrent first callers all get the same object.
Option Strict Off
Option Explicit On


Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    Private Shared m_Value As MySettings
    Private Shared m_SyncObject As Object = New Object

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Public Shared ReadOnly Property Value() As MySettings
        Get
            If (m_Value Is Nothing) Then
                SyncLock m_SyncObject
                    ' Checked again inside the lock because another thread may have created it
                    ' meanwhile.
                    If (m_Value Is Nothing) Then
                        m_Value = New MySettings()
                    End If
                End SyncLock
            End If
            Return m_Value
        End Get
    End Property
End Class
