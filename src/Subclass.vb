''' <summary>
''' Attaches to an existing window handle and runs each of its messages through WndProc, which
''' raises CallBackProc only while SubClass is True; a handler may change the message or set cancel.
''' </summary>
Public Class Subclass
    Inherits System.Windows.Forms.NativeWindow

    Event CallBackProc(ByRef m As System.Windows.Forms.Message, ByRef cancel As Boolean)
    Public Sub New(ByVal handle As IntPtr)
        ' Assign handle to let WndProc event procedure can be call
        Me.AssignHandle(handle)
    End Sub
    Private m_Subclassed As Boolean = False
    Public Property SubClass() As Boolean
        Get
            Return m_Subclassed
        End Get
        Set(ByVal value As Boolean)
            m_Subclassed = value
        End Set
    End Property

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim cancel As Boolean = False
        If m_Subclassed Then
            RaiseEvent CallBackProc(m, cancel)
        End If
        ' Cancelled messages skip the base WndProc; its exceptions are swallowed.
        If Not cancel Then
            Try
                MyBase.WndProc(m)
            Catch ex As Exception
            End Try
        End If
    End Sub
End Class
