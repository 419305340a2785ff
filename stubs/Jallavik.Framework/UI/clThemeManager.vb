' Stand-in for the framework's theme manager: themes are named colour sets kept in Resources\Themes\Config.Temi.xml;
' a theme colours the tool and menu bars (through their renderer) and the windows' background.
Imports System.IO
Imports System.Xml
Imports Jallavik.Framework.App

Namespace Jallavik.Framework.UI

    Public Class clThemeManager

        ''' <summary>
        ''' I colori di un tema, per nome: Sfondo, BarraInizio, BarraFine, Menu, Selezione, Bordo.
        ''' </summary>
        Public Shared ReadOnly NomiColori() As String = {"Sfondo", "BarraInizio", "BarraFine", "Menu", "Selezione", "Bordo"}

        Public ReadOnly Property FileTemi() As String
            Get
                Return Path.Combine(Application.StartupPath, "Resources", "Themes", "Config.Temi.xml")
            End Get
        End Property

        ''' <summary>
        ''' Il tema predefinito del framework, salvato nelle sue impostazioni.
        ''' </summary>
        Public Property ThemeInSettings() As String
            Get
                Return FrameworkSettings.Default.Theme
            End Get
            Set(ByVal value As String)
                FrameworkSettings.Default.Theme = If(value, String.Empty)
                FrameworkSettings.Default.Save()
            End Set
        End Property

        ''' <summary>
        ''' I nomi dei temi salvati: una lista nuova a ogni chiamata.
        ''' </summary>
        Public Function GetThemeList() As List(Of String)
            Return LeggiTemi().Keys.ToList()
        End Function

        Public Function LeggiTemi() As Dictionary(Of String, Dictionary(Of String, Color))
            Dim dic As New Dictionary(Of String, Dictionary(Of String, Color))
            If Not File.Exists(FileTemi) Then Return dic
            Dim xDoc As New XmlDocument
            xDoc.Load(FileTemi)
            For Each xTema As XmlElement In xDoc.DocumentElement.SelectNodes("Tema")
                Dim colori As New Dictionary(Of String, Color)
                For Each sNome As String In NomiColori
                    If xTema.HasAttribute(sNome) Then colori(sNome) = ColorTranslator.FromHtml(xTema.GetAttribute(sNome))
                Next
                dic(xTema.GetAttribute("Nome")) = colori
            Next
            Return dic
        End Function

        ''' <summary>
        ''' Salva (o sostituisce) il tema sNome con i suoi colori.
        ''' </summary>
        Public Sub SaveTheme(ByVal sNome As String, ByVal colori As Dictionary(Of String, Color))
            Dim dic = LeggiTemi()
            dic(sNome) = colori
            Directory.CreateDirectory(Path.GetDirectoryName(FileTemi))
            Dim xDoc As New XmlDocument
            xDoc.AppendChild(xDoc.CreateElement("Temi"))
            For Each kv In dic
                Dim xTema As XmlElement = xDoc.CreateElement("Tema")
                xTema.SetAttribute("Nome", kv.Key)
                For Each c In kv.Value
                    xTema.SetAttribute(c.Key, ColorTranslator.ToHtml(c.Value))
                Next
                xDoc.DocumentElement.AppendChild(xTema)
            Next
            xDoc.Save(FileTemi)
        End Sub

        ''' <summary>
        ''' Applica il tema sNome; False se non c'è.
        ''' </summary>
        Public Function LoadTheme(ByVal sNome As String) As Boolean
            Dim colori As Dictionary(Of String, Color) = Nothing
            If Not LeggiTemi().TryGetValue(sNome, colori) Then Return False
            ApplyColors(colori)
            Return True
        End Function

        ''' <summary>
        ''' Torna ai colori di sistema.
        ''' </summary>
        Public Sub DefaultTheme()
            ApplyColors(New Dictionary(Of String, Color))
        End Sub

        Public Sub ApplyColors(ByVal colori As Dictionary(Of String, Color))
            ToolStripManager.Renderer = New ToolStripProfessionalRenderer(New TabellaColori(colori))
            Dim colSfondo As Color = If(colori.ContainsKey("Sfondo"), colori("Sfondo"), SystemColors.Control)
            For Each frm As Form In Application.OpenForms
                frm.BackColor = colSfondo
                frm.Refresh()
            Next
        End Sub

        Private Class TabellaColori
            Inherits ProfessionalColorTable

            Private ReadOnly mColori As Dictionary(Of String, Color)

            Public Sub New(ByVal colori As Dictionary(Of String, Color))
                mColori = colori
            End Sub

            Private Function Colore(ByVal sNome As String, ByVal colBase As Color) As Color
                Return If(mColori.ContainsKey(sNome), mColori(sNome), colBase)
            End Function

            Public Overrides ReadOnly Property ToolStripGradientBegin As Color
                Get
                    Return Colore("BarraInizio", MyBase.ToolStripGradientBegin)
                End Get
            End Property
            Public Overrides ReadOnly Property ToolStripGradientMiddle As Color
                Get
                    Return Colore("BarraInizio", MyBase.ToolStripGradientMiddle)
                End Get
            End Property
            Public Overrides ReadOnly Property ToolStripGradientEnd As Color
                Get
                    Return Colore("BarraFine", MyBase.ToolStripGradientEnd)
                End Get
            End Property
            Public Overrides ReadOnly Property MenuStripGradientBegin As Color
                Get
                    Return Colore("Menu", MyBase.MenuStripGradientBegin)
                End Get
            End Property
            Public Overrides ReadOnly Property MenuStripGradientEnd As Color
                Get
                    Return Colore("Menu", MyBase.MenuStripGradientEnd)
                End Get
            End Property
            Public Overrides ReadOnly Property StatusStripGradientBegin As Color
                Get
                    Return Colore("BarraInizio", MyBase.StatusStripGradientBegin)
                End Get
            End Property
            Public Overrides ReadOnly Property StatusStripGradientEnd As Color
                Get
                    Return Colore("BarraFine", MyBase.StatusStripGradientEnd)
                End Get
            End Property
            Public Overrides ReadOnly Property MenuItemSelected As Color
                Get
                    Return Colore("Selezione", MyBase.MenuItemSelected)
                End Get
            End Property
            Public Overrides ReadOnly Property ButtonSelectedHighlight As Color
                Get
                    Return Colore("Selezione", MyBase.ButtonSelectedHighlight)
                End Get
            End Property
            Public Overrides ReadOnly Property MenuItemBorder As Color
                Get
                    Return Colore("Bordo", MyBase.MenuItemBorder)
                End Get
            End Property
            Public Overrides ReadOnly Property ToolStripBorder As Color
                Get
                    Return Colore("Bordo", MyBase.ToolStripBorder)
                End Get
            End Property
        End Class

    End Class

End Namespace
