Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class Messages

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("LanbeLio.Messages", GetType(Messages).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property Alert_Attentionvousnavezpassauvegardelacalibrationquitter() As String
            Get
                Return ResourceManager.GetString("Alert_Attentionvousnavezpassauvegardelacalibrationquitter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Attentionvousnavezpassauvegarderlaconfigurationdufantome() As String
            Get
                Return ResourceManager.GetString("Alert_Attentionvousnavezpassauvegarderlaconfigurationdufantome", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Aucunidtpspatient() As String
            Get
                Return ResourceManager.GetString("Alert_Aucunidtpspatient", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Aucunnomtpspatient() As String
            Get
                Return ResourceManager.GetString("Alert_Aucunnomtpspatient", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Autotesttermine() As String
            Get
                Return ResourceManager.GetString("Alert_Autotesttermine", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Calibrationautomatiqueterminee() As String
            Get
                Return ResourceManager.GetString("Alert_Calibrationautomatiqueterminee", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Calibrationcorrectementenregistree() As String
            Get
                Return ResourceManager.GetString("Alert_Calibrationcorrectementenregistree", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Confirmation() As String
            Get
                Return ResourceManager.GetString("Alert_Confirmation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_ConfirmColorCopy() As String
            Get
                Return ResourceManager.GetString("Alert_ConfirmColorCopy", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_DepartCetteInstallation() As String
            Get
                Return ResourceManager.GetString("Alert_DepartCetteInstallation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_ErreurOuvertureFichier() As String
            Get
                Return ResourceManager.GetString("Alert_ErreurOuvertureFichier", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Error() As String
            Get
                Return ResourceManager.GetString("Alert_Error", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_ErrorReInitTete() As String
            Get
                Return ResourceManager.GetString("Alert_ErrorReInitTete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_ErrorReInitToutesTetes() As String
            Get
                Return ResourceManager.GetString("Alert_ErrorReInitToutesTetes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Etalonnageinterrompu() As String
            Get
                Return ResourceManager.GetString("Alert_Etalonnageinterrompu", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_EtalonnageNombreDePoint() As String
            Get
                Return ResourceManager.GetString("Alert_EtalonnageNombreDePoint", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_FormatIncorect() As String
            Get
                Return ResourceManager.GetString("Alert_FormatIncorect", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Impdedalignerlatete0aveclelaser12() As String
            Get
                Return ResourceManager.GetString("Alert_Impdedalignerlatete0aveclelaser12", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_ImpEffectlareinitialisationdelatete01() As String
            Get
                Return ResourceManager.GetString("Alert_ImpEffectlareinitialisationdelatete01", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_ImpossibledecommuniqueraveclefantomeAssurezvousquilestcorrectementalimente() As String
            Get
                Return ResourceManager.GetString("Alert_ImpossibledecommuniqueraveclefantomeAssurezvousquilestcorrectementalimente", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_ImpossibleDeConvertirLesOrientationsDeCellule() As String
            Get
                Return ResourceManager.GetString("Alert_ImpossibleDeConvertirLesOrientationsDeCellule", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_ImpossibleDeConvertirLesParametresGlobaux() As String
            Get
                Return ResourceManager.GetString("Alert_ImpossibleDeConvertirLesParametresGlobaux", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_ImpossibleDeConvertirLesParametresSpecifiquesAuxTetes() As String
            Get
                Return ResourceManager.GetString("Alert_ImpossibleDeConvertirLesParametresSpecifiquesAuxTetes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Laconfigurationdufantomeaeteenregistre() As String
            Get
                Return ResourceManager.GetString("Alert_Laconfigurationdufantomeaeteenregistre", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Lesdeuxmotsdepassesnecorrespondentpas() As String
            Get
                Return ResourceManager.GetString("Alert_Lesdeuxmotsdepassesnecorrespondentpas", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Mercidesaisirlaconfirmationdumotdepassedelutilisateur() As String
            Get
                Return ResourceManager.GetString("Alert_Mercidesaisirlaconfirmationdumotdepassedelutilisateur", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Mercidesaisirlemotdepassedelutilisateur() As String
            Get
                Return ResourceManager.GetString("Alert_Mercidesaisirlemotdepassedelutilisateur", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Mercidesaisirleusernamedelutilisateur() As String
            Get
                Return ResourceManager.GetString("Alert_Mercidesaisirleusernamedelutilisateur", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Mercidesaisirunderoulementsuperieurazero() As String
            Get
                Return ResourceManager.GetString("Alert_Mercidesaisirunderoulementsuperieurazero", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Mercidesaisirunusernameetunpassword() As String
            Get
                Return ResourceManager.GetString("Alert_Mercidesaisirunusernameetunpassword", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Mercideselectionnerunprofil() As String
            Get
                Return ResourceManager.GetString("Alert_Mercideselectionnerunprofil", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Motdepasseerrone() As String
            Get
                Return ResourceManager.GetString("Alert_Motdepasseerrone", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Operationinterrompue() As String
            Get
                Return ResourceManager.GetString("Alert_Operationinterrompue", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Posdestetesauzeromaterielencours() As String
            Get
                Return ResourceManager.GetString("Alert_Posdestetesauzeromaterielencours", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Positionmoteurinvalide() As String
            Get
                Return ResourceManager.GetString("Alert_Positionmoteurinvalide", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Problèmelorsdelenregistrementdelacalibration() As String
            Get
                Return ResourceManager.GetString("Alert_Problèmelorsdelenregistrementdelacalibration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Probmateriellorsdudeplacement0() As String
            Get
                Return ResourceManager.GetString("Alert_Probmateriellorsdudeplacement0", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Quitter() As String
            Get
                Return ResourceManager.GetString("Alert_Quitter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_SelectAxes() As String
            Get
                Return ResourceManager.GetString("Alert_SelectAxes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_SelectTimerValue() As String
            Get
                Return ResourceManager.GetString("Alert_SelectTimerValue", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_testException() As String
            Get
                Return ResourceManager.GetString("Alert_testException", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_thereisunsaveddata() As String
            Get
                Return ResourceManager.GetString("Alert_thereisunsaveddata", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_TooltipQuiter() As String
            Get
                Return ResourceManager.GetString("Alert_TooltipQuiter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Uneerreurestsurvenuelorsdelajoutdelutilisateur() As String
            Get
                Return ResourceManager.GetString("Alert_Uneerreurestsurvenuelorsdelajoutdelutilisateur", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Uneerreurestsurvenuelorsdelamodificationdelutilisateur() As String
            Get
                Return ResourceManager.GetString("Alert_Uneerreurestsurvenuelorsdelamodificationdelutilisateur", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Uneerreurestsurvenuelorsdelasuppressiondelutilisateur() As String
            Get
                Return ResourceManager.GetString("Alert_Uneerreurestsurvenuelorsdelasuppressiondelutilisateur", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Uneerreurestsurvenuelorsduchargementdesutilisateurs() As String
            Get
                Return ResourceManager.GetString("Alert_Uneerreurestsurvenuelorsduchargementdesutilisateurs", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Uneerreurestsurvenuependantlimport() As String
            Get
                Return ResourceManager.GetString("Alert_Uneerreurestsurvenuependantlimport", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Veuillezentrerunnombredepointsentier() As String
            Get
                Return ResourceManager.GetString("Alert_Veuillezentrerunnombredepointsentier", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_VeuillezPositionercorrectementLaregle() As String
            Get
                Return ResourceManager.GetString("Alert_VeuillezPositionercorrectementLaregle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_veuillezpositionneretalonneur() As String
            Get
                Return ResourceManager.GetString("Alert_veuillezpositionneretalonneur", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Voulezvousvraimentquitterlapplication() As String
            Get
                Return ResourceManager.GetString("Alert_Voulezvousvraimentquitterlapplication", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Voulezvousvraimentsupprimerlutilisateur() As String
            Get
                Return ResourceManager.GetString("Alert_Voulezvousvraimentsupprimerlutilisateur", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Vousnavezselectionneaucunpointledeplacementautomatiquenepeutsefaire() As String
            Get
                Return ResourceManager.GetString("Alert_Vousnavezselectionneaucunpointledeplacementautomatiquenepeutsefaire", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Alert_Vousnavezselectionneaucunpointledeplacementsemiautomatiquenepeutsefaire() As String
            Get
                Return ResourceManager.GetString("Alert_Vousnavezselectionneaucunpointledeplacementsemiautomatiquenepeutsefaire", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Confirm_etalonnageabieneteenregistre() As String
            Get
                Return ResourceManager.GetString("Confirm_etalonnageabieneteenregistre", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CouleurRouge() As String
            Get
                Return ResourceManager.GetString("CouleurRouge", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CouleurVert() As String
            Get
                Return ResourceManager.GetString("CouleurVert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Etalonnage_Interpolation() As String
            Get
                Return ResourceManager.GetString("Etalonnage_Interpolation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Etalonnage_WithAxisCalibration() As String
            Get
                Return ResourceManager.GetString("Etalonnage_WithAxisCalibration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Etalonnage_WithoutAxisCalibration() As String
            Get
                Return ResourceManager.GetString("Etalonnage_WithoutAxisCalibration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Info_Moving() As String
            Get
                Return ResourceManager.GetString("Info_Moving", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Info_Waiting() As String
            Get
                Return ResourceManager.GetString("Info_Waiting", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PackCreated() As String
            Get
                Return ResourceManager.GetString("PackCreated", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PackNotAvailable() As String
            Get
                Return ResourceManager.GetString("PackNotAvailable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WinTitleAutoAxisCalib() As String
            Get
                Return ResourceManager.GetString("WinTitleAutoAxisCalib", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WinTitleMain() As String
            Get
                Return ResourceManager.GetString("WinTitleMain", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WinTitleManualAxisCalib() As String
            Get
                Return ResourceManager.GetString("WinTitleManualAxisCalib", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
