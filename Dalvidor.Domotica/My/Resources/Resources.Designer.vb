Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Dalvidor.Domotica.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to the remote-control view telecomando1.
        '''</summary>
        Friend ReadOnly Property telecomando1() As String
            Get
                Return ResourceManager.GetString("telecomando1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to the remote-control view telecomando2.
        '''</summary>
        Friend ReadOnly Property telecomando2() As String
            Get
                Return ResourceManager.GetString("telecomando2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to the remote-control view telecomando3.
        '''</summary>
        Friend ReadOnly Property telecomando3() As String
            Get
                Return ResourceManager.GetString("telecomando3", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to the remote-control view telecomando4.
        '''</summary>
        Friend ReadOnly Property telecomando4() As String
            Get
                Return ResourceManager.GetString("telecomando4", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to the remote-control view telecomando5.
        '''</summary>
        Friend ReadOnly Property telecomando5() As String
            Get
                Return ResourceManager.GetString("telecomando5", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
