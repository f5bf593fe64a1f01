Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GESTION_TRS_VELDANIA_2016.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Remplace la propriété CurrentUICulture du thread actuel pour toutes
        '''  les recherches de ressources à l'aide de cette classe de ressource fortement typée.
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
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property APropos() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("APropos", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Base_TRS_VELDANIA() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Base_TRS_VELDANIA", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Bouton_Fermer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bouton_Fermer", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Bouton_Fermer_100_x_100() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bouton_Fermer_100_x_100", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Bouton_Fermer_70_x_70() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bouton_Fermer_70_x_70", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Bouton_Fermer_Moyen() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bouton_Fermer_Moyen", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Bouton_Fermer_Petit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bouton_Fermer_Petit", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Disquette() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Disquette", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Engrenage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Engrenage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Icon semblable à (Icône).
        '''</summary>
        Friend ReadOnly Property GPAO_VELDANIA() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("GPAO_VELDANIA", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à  &lt;!DOCTYPE html&gt;
        '''&lt;html&gt;
        '''&lt;body&gt;
        '''&lt;div&gt;
        '''AT Absents&lt;br&gt;
        '''ABSENCES NON PREVUES
        '''&lt;/div&gt;&lt;html&gt;, 
        '''  &lt;body&gt;
        '''    &lt;div&gt;
        '''      SAISIE DES PIECES MANQUANTES&lt;br&gt;
        '''Veuillez entrez vos initiales
        '''      
        '''    &lt;/div&gt;&lt;html&gt;
        '''  &lt;body&gt;
        '''    &lt;div&gt;
        '''      SAISIE DES PIECES HS
        '''      &lt;br&gt;
        '''Veuillez entrez vos initiales
        '''
        '''  
        '''      &lt;/div&gt;
        '''  
        '''&lt;/body&gt;
        '''&lt;/html&gt;.
        '''</summary>
        Friend ReadOnly Property HTMLAtVELDANIA() As String
            Get
                Return ResourceManager.GetString("HTMLAtVELDANIA", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à 
        '''&lt;!DOCTYPE html&gt;
        '''&lt;html&gt;
        '''&lt;body&gt;
        '''&lt;fieldset&gt;
        '''DONNEES REQUISES POUR BON DE COMMANDE M.A.  
        '''&lt;br&gt;Chantier N°chantier:&lt;br&gt;&lt;legend&gt;
        '''REQUIS&lt;/legend&gt;
        ''' 
        '''  &lt;Table border=1&gt;
        '''                
        '''                  &lt;tr&gt;
        '''                    &lt;th&gt;Angle du terminal d&apos;extremité&lt;br&gt;par rapport à la dress   Goupille&lt;/th&gt;&lt;br&gt;&lt;Br&gt;&lt;th rowspan=&apos;3&apos;&gt;&lt;/th&gt;&lt;th&gt;X&lt;/th&gt;&lt;th&gt;Y&lt;/th&gt;&lt;th&gt;Z&lt;/th&gt;&lt;Br&gt;
        '''                  &lt;/tr&gt;
        '''                  Une valeur comprise entre -30.0° et 150.0°
        '''                &lt;tr&gt;
        '''                    &lt;th&gt;Entraxe&lt;br&gt;de la dress  Goupille&lt;/th&gt;&lt;th&gt;&lt;/th&gt;&lt;th&gt;X&lt;/th&gt;&lt;th&gt;Y&lt;/th&gt;&lt;th&gt;Z&lt;/th&gt;&lt;Br&gt;
        '''                  &lt;/tr&gt;
        '''                  Une valeur entiere comprise entre 100mm et 370mm
        '''                &lt; [le reste de la chaîne a été tronqué] &quot;;.
        '''</summary>
        Friend ReadOnly Property HTMLMAC() As String
            Get
                Return ResourceManager.GetString("HTMLMAC", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Icon semblable à (Icône).
        '''</summary>
        Friend ReadOnly Property Journal() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Journal", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à &lt;tailleCSS&gt;l&lt;/tailleCSS&gt;.
        '''</summary>
        Friend ReadOnly Property Large() As String
            Get
                Return ResourceManager.GetString("Large", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Loupe_et_lignes() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Loupe_et_lignes", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à select code_preparation from Macrophase where ACt_N = &apos;MAC&apos; and CLECODE = &apos;080&apos;.
        '''</summary>
        Friend ReadOnly Property LsCodeMAC() As String
            Get
                Return ResourceManager.GetString("LsCodeMAC", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à select numéroEnregistrement, Phase from suivJourTRS where prog = {0} and phase in ({1}).
        '''</summary>
        Friend ReadOnly Property LsCodeTRS() As String
            Get
                Return ResourceManager.GetString("LsCodeTRS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à &lt;tailleCSS&gt;m&lt;/tailleCSS&gt;.
        '''</summary>
        Friend ReadOnly Property medium() As String
            Get
                Return ResourceManager.GetString("medium", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à &lt;tailleCSS&gt;mp&lt;/tailleCSS&gt;.
        '''</summary>
        Friend ReadOnly Property mediumPlus() As String
            Get
                Return ResourceManager.GetString("mediumPlus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Rght(String(LongueurMaxi;&apos;0&apos;) &amp; CStr({0});LongueurMaxi).
        '''</summary>
        Friend ReadOnly Property ParAppli() As String
            Get
                Return ResourceManager.GetString("ParAppli", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à &lt;tailleCSS&gt;p&lt;/tailleCSS&gt;.
        '''</summary>
        Friend ReadOnly Property phone() As String
            Get
                Return ResourceManager.GetString("phone", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property SAFC() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SAFC", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Sigle_VELDANIA() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sigle_VELDANIA", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à &lt;link type=&quot;text/css&quot; rel=&quot;stylesheet&quot; href=&quot;styleHTML.css&quot; /&gt;.
        '''</summary>
        Friend ReadOnly Property stylePrincipal() As String
            Get
                Return ResourceManager.GetString("stylePrincipal", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Byte[].
        '''</summary>
        Friend ReadOnly Property System() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("System", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Valider_Carré() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Valider_Carré", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Valider_Carré_Moyen() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Valider_Carré_Moyen", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Valider_Carré_Petit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Valider_Carré_Petit", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
