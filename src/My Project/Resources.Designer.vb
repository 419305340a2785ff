Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' Accesso tipizzato alle immagini del programma (My Project\Resources.resx).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Jallavik.Macchine.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property CEM4v4s16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CEM4v4s16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CEM4v4s256() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CEM4v4s256", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CEM4v4s32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CEM4v4s32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FileSharings16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FileSharings16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TextModels16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TextModels16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UpdZZZs16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UpdZZZs16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property autSistemas32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("autSistemas32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property dbs32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("dbs32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property exps32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("exps32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property frmPig() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("frmPig", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property imps32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("imps32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mnuFileBackupDBs16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mnuFileBackupDBs16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mnuFilePrintSetups16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mnuFilePrintSetups16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mnuFileRestoreDBs16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mnuFileRestoreDBs16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mnuFolderUpdates16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mnuFolderUpdates16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mnuHelpIndexs16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mnuHelpIndexs16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mnuHelpSearchs16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mnuHelpSearchs16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mnuHelpSuggerimenti() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mnuHelpSuggerimenti", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mnuLocaleENs16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mnuLocaleENs16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mnuLocaleITs16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mnuLocaleITs16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mnuSearchs16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mnuSearchs16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mnuToolCheckLists16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mnuToolCheckLists16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mnuToolCnnOptionss16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mnuToolCnnOptionss16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property palettes16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("palettes16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrAdds16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrAdds16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrBugs16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrBugs16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrCheckUpdates16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrCheckUpdates16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrConnects16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrConnects16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrCopys16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrCopys16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrCopys24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrCopys24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrCuts16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrCuts16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrCuts24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrCuts24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrDels16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrDels16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrDels24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrDels24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrExports16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrExports16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrExports24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrExports24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrHelpTopics16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrHelpTopics16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrHelps16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrHelps16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrHomeSettings16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrHomeSettings16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrHomeSettings24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrHomeSettings24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrHomes16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrHomes16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrHomes24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrHomes24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrManPericolis16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrManPericolis16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrManSegnaletica16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrManSegnaletica16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrManSezionis16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrManSezionis16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrManUtentis16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrManUtentis16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrManages16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrManages16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrManages24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrManages24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrNewWizards16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrNewWizards16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrNewWizards24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrNewWizards24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrNormas16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrNormas16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrNormes16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrNormes16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrPDF() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrPDF", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrPastes16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrPastes16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrPastes24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrPastes24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrPauses16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrPauses16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrPlayAlls16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrPlayAlls16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrPlays16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrPlays16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrPrintPreviews16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrPrintPreviews16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrPrintPreviews24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrPrintPreviews24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrPrints16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrPrints16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrPrints24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrPrints24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrPro01s24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrPro01s24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrPros16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrPros16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrRedos16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrRedos16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrRedos24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrRedos24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrRefreshs16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrRefreshs16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrSaveAlls16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrSaveAlls16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrSaveAlls24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrSaveAlls24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrShutDowns16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrShutDowns16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrSocietas16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrSocietas16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrUndos16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrUndos16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrUndos24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrUndos24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tbrUtentes16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tbrUtentes16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
