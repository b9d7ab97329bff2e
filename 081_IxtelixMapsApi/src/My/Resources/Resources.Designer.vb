Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Ixtelix.Maps.Api.Resources", GetType(Resources).Assembly)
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
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;!DOCTYPE html&gt;
        '''&lt;html&gt;
        '''&lt;head&gt;
        '''  &lt;meta charset=&quot;utf-8&quot;&gt;
        '''  &lt;title&gt;Ixtelix.Maps.Api&lt;/title&gt;
        '''  &lt;link rel=&quot;stylesheet&quot; type=&quot;text/css&quot; href=&quot;style.css&quot;/&gt;
        '''  &lt;script src=&quot;https://maps.googleapis.com/maps/api/js?[KEY]&quot;&gt;&lt;/script&gt;
        '''  &lt;script type=&quot;text/javascript&quot; src=&quot;javascript.js&quot;&gt;&lt;/script&gt;
        '''&lt;/head&gt;
        '''  &lt;body onload=&quot;initialize()&quot;&gt;
        '''     &lt;div class=&quot;thecontainer&quot;&gt;
        '''        &lt;div id=&quot;map&quot; class=&quot;themap&quot;&gt;&lt;/div&gt;
        '''     &lt;/div&gt;
        '''  &lt;/body&gt;
        '''&lt;/html&gt;.
        '''</summary>
        Friend ReadOnly Property index() As String
            Get
                Return ResourceManager.GetString("index", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to var geocoder;
        '''var map;
        '''var location = &apos;Switzerland&apos;;
        '''var long = 0.00000;
        '''var lat = 0.00000;
        '''var geocoder = new google.maps.Geocoder();
        '''var directionsService = new google.maps.DirectionsService();
        '''var directionsDisplay = new google.maps.DirectionsRenderer();
        '''var map;
        '''var street;
        '''var zip;
        '''var city;
        '''var GeoPos;
        '''var company;
        '''var location;
        '''//------------------------------------------------------------------
        '''//Initialize Map
        '''function initialize() {
        '''   geocoder = new google.maps.Geocoder();
        '''   var options = {
        '''      zoom: 13,
        '''      center: new google.maps [rest of string was truncated]&quot;;.
        '''</summary>
        Friend ReadOnly Property javascript() As String
            Get
                Return ResourceManager.GetString("javascript", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to html, body { height: 100%; margin: 0; padding: 0; }
        '''.thecontainer {
        '''   clear: both;
        '''   height: 100%;
        '''   margin: 0;
        '''}
        '''.themap {
        '''   margin: 0 0 0 0;
        '''   float: left;
        '''   width: 450px;
        '''   padding-right: 1rem;
        '''   height: 100%;
        '''}.
        '''</summary>
        Friend ReadOnly Property style() As String
            Get
                Return ResourceManager.GetString("style", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
