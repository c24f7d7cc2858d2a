Namespace My.Resources

    ''' <summary>
    ''' The German text of each pair is StringN, the English one StringN+1.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("NetCon.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property String5() As String
            Get
                Return ResourceManager.GetString("String5")
            End Get
        End Property

        Friend ReadOnly Property String7() As String
            Get
                Return ResourceManager.GetString("String7")
            End Get
        End Property

        Friend ReadOnly Property String9() As String
            Get
                Return ResourceManager.GetString("String9")
            End Get
        End Property

        Friend ReadOnly Property String11() As String
            Get
                Return ResourceManager.GetString("String11")
            End Get
        End Property

        Friend ReadOnly Property String67() As String
            Get
                Return ResourceManager.GetString("String67")
            End Get
        End Property

    End Module

End Namespace
