Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class messages
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New()
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("OpenVault.messages", GetType(messages).Assembly)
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
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property A1() As String
            Get
                Return ResourceManager.GetString("A1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property A10() As String
            Get
                Return ResourceManager.GetString("A10", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property A11() As String
            Get
                Return ResourceManager.GetString("A11", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property A12() As String
            Get
                Return ResourceManager.GetString("A12", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property A2() As String
            Get
                Return ResourceManager.GetString("A2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property A3() As String
            Get
                Return ResourceManager.GetString("A3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property A4() As String
            Get
                Return ResourceManager.GetString("A4", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property A5() As String
            Get
                Return ResourceManager.GetString("A5", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property A6() As String
            Get
                Return ResourceManager.GetString("A6", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property A7() As String
            Get
                Return ResourceManager.GetString("A7", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property A8() As String
            Get
                Return ResourceManager.GetString("A8", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property A9() As String
            Get
                Return ResourceManager.GetString("A9", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
