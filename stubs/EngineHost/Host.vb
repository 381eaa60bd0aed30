' Stands in for the Outlook add-in engine (the maker's host program, not rebuilt): the host object an
' options page gets through SetHost.
Imports ElnetoInterfaceEngine

Public Class Host
    Private ReadOnly m_engine As Engine

    Public Sub New(engine As Engine)
        m_engine = engine
    End Sub

    Public ReadOnly Property OutlookApplication As Object
        Get
            Return m_engine.App
        End Get
    End Property

    Public ReadOnly Property Engine As IEngineAPI
        Get
            Return m_engine
        End Get
    End Property

    Public Sub OnStatusChange()
        Console.WriteLine("options changed")
    End Sub
End Class
