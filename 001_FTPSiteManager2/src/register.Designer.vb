Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Friend Class register
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("FTPSiteManager2.register", GetType(register).Assembly)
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
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property abort() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("abort", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property about_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("about_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property about_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("about_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property about_32x321() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("about_32x321", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property about_32x322() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("about_32x322", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property addconnexion_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("addconnexion_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property arrowleft_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("arrowleft_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property back_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("back_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property back_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("back_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property backupsite_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("backupsite_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property cleansite_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("cleansite_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property connect() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("connect", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property connect_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("connect_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property connect_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("connect_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property delete_connexion() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("delete connexion", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property delete_file() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("delete file", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property deleteconnexion_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("deleteconnexion_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property deleteconnexion_32x321() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("deleteconnexion_32x321", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property disconnect_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("disconnect_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property disconnect_16x161() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("disconnect_16x161", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property disconnect_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("disconnect_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property download() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("download", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property file_refresh_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("file_refresh_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property filedelete_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("filedelete_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property fileexecute_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("fileexecute_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property fileexecute_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("fileexecute_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property filefolder_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("filefolder_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property filerename_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("filerename_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property fileupload_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("fileupload_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property fileupload_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("fileupload_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property folder() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("folder", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ftpinstall_120x260() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ftpinstall_120x260", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ftpintro_480x240() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ftpintro_480x240", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property help_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("help_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property help_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("help_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property mkdir() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("mkdir", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property options_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("options_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property options_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("options_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property propertiesconnexion_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("propertiesconnexion_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property propertiesconnexion_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("propertiesconnexion_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property quit_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("quit_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property refresh() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("refresh", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property refresh_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("refresh_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property refresh_16x161() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("refresh_16x161", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string.
    '''</summary>
    Friend Shared ReadOnly Property RES_REGKEY() As String
        Get
            Return ResourceManager.GetString("RES_REGKEY", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property server_refresh_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("server_refresh_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property serverdelete_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("serverdelete_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property serverdelete_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("serverdelete_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property serverdownload_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("serverdownload_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property serverdownload_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("serverdownload_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property serverexecute_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("serverexecute_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property serverexecute_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("serverexecute_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property serverfolder_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("serverfolder_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property serverfolder_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("serverfolder_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property serverrename_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("serverrename_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property serverrename_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("serverrename_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property up() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("up", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property updatelocalerfile_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("updatelocalerfile_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property updatelocalerfile_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("updatelocalerfile_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property updatelocalerfile_32x321() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("updatelocalerfile_32x321", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property updateserverfile_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("updateserverfile_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property updateserverfile_32x321() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("updateserverfile_32x321", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property uploadsite_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("uploadsite_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property view() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("view", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property viewXP() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("viewXP", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
End Class

End Namespace
