Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("BridaLix.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property DefaultConfig() As String
            Get
                Return ResourceManager.GetString("DefaultConfig", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property DefaultGeometry() As String
            Get
                Return ResourceManager.GetString("DefaultGeometry", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SectionBreak() As String
            Get
                Return ResourceManager.GetString("SectionBreak", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SetumeiDotSlide() As String
            Get
                Return ResourceManager.GetString("SetumeiDotSlide", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SetumeiOffSet() As String
            Get
                Return ResourceManager.GetString("SetumeiOffSet", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SetumeiOffSetPickPnt() As String
            Get
                Return ResourceManager.GetString("SetumeiOffSetPickPnt", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SetumeiPickLine() As String
            Get
                Return ResourceManager.GetString("SetumeiPickLine", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SetumeiPickLineDot() As String
            Get
                Return ResourceManager.GetString("SetumeiPickLineDot", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SetumeiSlide() As String
            Get
                Return ResourceManager.GetString("SetumeiSlide", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SetumeiSlideCopy() As String
            Get
                Return ResourceManager.GetString("SetumeiSlideCopy", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SetumeiSnapLine() As String
            Get
                Return ResourceManager.GetString("SetumeiSnapLine", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SetumeiSnapLineDot() As String
            Get
                Return ResourceManager.GetString("SetumeiSnapLineDot", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SetumeiSpinCopy() As String
            Get
                Return ResourceManager.GetString("SetumeiSpinCopy", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property 凡例() As String
            Get
                Return ResourceManager.GetString("凡例", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
