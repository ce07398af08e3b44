Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("DallaRa.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ConfigDefaults() As String
            Get
                Return ResourceManager.GetString("ConfigDefaults")
            End Get
        End Property

        Friend ReadOnly Property Click1() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Click1")
            End Get
        End Property

        Friend ReadOnly Property Click3() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Click3")
            End Get
        End Property

        Friend ReadOnly Property Click5() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Click5")
            End Get
        End Property

        Friend ReadOnly Property Click6() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Click6")
            End Get
        End Property

        Friend ReadOnly Property Click7() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Click7")
            End Get
        End Property
    End Module
End Namespace
