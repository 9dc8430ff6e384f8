'------------------------------------------------------------------------------
' Strongly typed access to Resources.resx, the project's named strings.
'------------------------------------------------------------------------------

Namespace My.Resources
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property
    End Module
End Namespace
