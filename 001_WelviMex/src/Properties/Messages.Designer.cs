namespace WelviMex.Properties {
    using System;
    
    
    /// <summary>
    ///   Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes de caractères localisées.
    /// </summary>
    // Cette classe a été générée automatiquement par la classe StronglyTypedResourceBuilder
    // à l'aide d'un outil, tel que ResGen ou Visual Studio.
    // Pour ajouter ou supprimer un membre, modifiez votre fichier .ResX, puis réexécutez ResGen
    // avec l'option /str ou régénérez votre projet VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    public class Messages {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Messages() {
        }
        
        /// <summary>
        ///   Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("WelviMex.Properties.Messages", typeof(Messages).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Remplace la propriété CurrentUICulture du thread actuel pour toutes
        ///   les recherches de ressources à l'aide de cette classe de ressources fortement typée.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le fichier de calibration des axes n&apos;est pas correct..
        /// </summary>
        public static string AxisCalibFileCorrupted {
            get {
                return ResourceManager.GetString("AxisCalibFileCorrupted", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Bleu.
        /// </summary>
        public static string CouleurLaser_Ete {
            get {
                return ResourceManager.GetString("CouleurLaser_Ete", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Rouge.
        /// </summary>
        public static string CouleurLaser_Rou {
            get {
                return ResourceManager.GetString("CouleurLaser_Rou", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Vert.
        /// </summary>
        public static string CouleurLaser_Ver {
            get {
                return ResourceManager.GetString("CouleurLaser_Ver", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à version de l&apos;App :.
        /// </summary>
        public static string CQ_ApplicationVersion {
            get {
                return ResourceManager.GetString("CQ_ApplicationVersion", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Erreur en x =.
        /// </summary>
        public static string CQ_Axe_x {
            get {
                return ResourceManager.GetString("CQ_Axe_x", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Erreur en y =.
        /// </summary>
        public static string CQ_Axe_y {
            get {
                return ResourceManager.GetString("CQ_Axe_y", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Erreur en z =.
        /// </summary>
        public static string CQ_Axe_z {
            get {
                return ResourceManager.GetString("CQ_Axe_z", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Mètrologue:.
        /// </summary>
        public static string CQ_CalibrationMadeBy {
            get {
                return ResourceManager.GetString("CQ_CalibrationMadeBy", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Manu-Delta.
        /// </summary>
        public static string CQ_CalibrationManualBy {
            get {
                return ResourceManager.GetString("CQ_CalibrationManualBy", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à SmartDelta.
        /// </summary>
        public static string CQ_CalibrationSmartBy {
            get {
                return ResourceManager.GetString("CQ_CalibrationSmartBy", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Centre de Rouge.
        /// </summary>
        public static string CQ_Centre {
            get {
                return ResourceManager.GetString("CQ_Centre", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Date de test :.
        /// </summary>
        public static string CQ_Date {
            get {
                return ResourceManager.GetString("CQ_Date", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à déplacement demandé = .
        /// </summary>
        public static string CQ_deplacementDemande {
            get {
                return ResourceManager.GetString("CQ_deplacementDemande", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à déplacement obtenu = .
        /// </summary>
        public static string CQ_deplacementObtenu {
            get {
                return ResourceManager.GetString("CQ_deplacementObtenu", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Message de l&apos;anormalité relevée:.
        /// </summary>
        public static string CQ_Message {
            get {
                return ResourceManager.GetString("CQ_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Nouveaux coefficients d&apos;étalonnage.
        /// </summary>
        public static string CQ_NewCal {
            get {
                return ResourceManager.GetString("CQ_NewCal", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tolérence =  0.5 mm.
        /// </summary>
        public static string CQ_Norme {
            get {
                return ResourceManager.GetString("CQ_Norme", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Anciens coefficients d&apos;étalonnage.
        /// </summary>
        public static string CQ_OldCal {
            get {
                return ResourceManager.GetString("CQ_OldCal", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Contrôle qualité effectuer  :.
        /// </summary>
        public static string CQ_patient {
            get {
                return ResourceManager.GetString("CQ_patient", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Signature.
        /// </summary>
        public static string CQ_Sign {
            get {
                return ResourceManager.GetString("CQ_Sign", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Heure de test  :.
        /// </summary>
        public static string CQ_time {
            get {
                return ResourceManager.GetString("CQ_time", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Compte-rendu du controle qualité des lasers:.
        /// </summary>
        public static string CQ_Titre {
            get {
                return ResourceManager.GetString("CQ_Titre", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Rail.
        /// </summary>
        public static string EnumMot_Rail {
            get {
                return ResourceManager.GetString("EnumMot_Rail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Rotation.
        /// </summary>
        public static string EnumMot_Rotation {
            get {
                return ResourceManager.GetString("EnumMot_Rotation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Basculement.
        /// </summary>
        public static string EnumMot_Tilt {
            get {
                return ResourceManager.GetString("EnumMot_Tilt", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à le fichier choisi est vide.
        /// </summary>
        public static string Err_CalibFileVoid {
            get {
                return ResourceManager.GetString("Err_CalibFileVoid", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Attention ! Les lasers n&apos;ont pas été calibrés correctement !
        ///Faites la calibration manuelle si besoin.
        ///
        ///Certaines fonctions non essentielles du logiciel seront désactivées.
        /// </summary>
        public static string Err_MustCalibrate {
            get {
                return ResourceManager.GetString("Err_MustCalibrate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Aucun laser soit &gt;= {0}.
        /// </summary>
        public static string Err_nodevice {
            get {
                return ResourceManager.GetString("Err_nodevice", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Collimateur non initialisé.
        /// </summary>
        public static string Err_notinit {
            get {
                return ResourceManager.GetString("Err_notinit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Erreur lors de l&apos;ouverture du pdf ! voir dans vos fichiers  CIBLE LASER -&gt; CQ .
        /// </summary>
        public static string Err_openpdf {
            get {
                return ResourceManager.GetString("Err_openpdf", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à un point-virgule manque.
        /// </summary>
        public static string Erreur_NoSemicolon {
            get {
                return ResourceManager.GetString("Erreur.NoSemicolon", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;utilisateur existe déjà, la création a échouée.
        /// </summary>
        public static string Erreur_UtilisateurExistant {
            get {
                return ResourceManager.GetString("Erreur.UtilisateurExistant", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à impossible de determiner dans quel axe se trouve le laser : {0}.
        /// </summary>
        public static string Exception_AxeEtaNonDet {
            get {
                return ResourceManager.GetString("Exception_AxeEtaNonDet", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tentative de calibration en boucle infinie, en attente de retour arriere.
        /// </summary>
        public static string Exception_CalibLooping {
            get {
                return ResourceManager.GetString("Exception_CalibLooping", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à inversion de la matrice de la régression impossible.
        /// </summary>
        public static string Exception_CalibRegressionPb {
            get {
                return ResourceManager.GetString("Exception_CalibRegressionPb", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impossible de déterminer dans quel cellule se trouve le laser Cellule : {0} Eta : {1}.
        /// </summary>
        public static string Exception_CelFanNonDet {
            get {
                return ResourceManager.GetString("Exception_CelFanNonDet", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à {0} n&apos;est pas définie.
        /// </summary>
        public static string Exception_CetTetNeGerPasCetAdrDeDev {
            get {
                return ResourceManager.GetString("Exception_CetTetNeGerPasCetAdrDeDev", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Deplacement Laser {0}.
        /// </summary>
        public static string Exception_DeplacementTeteX {
            get {
                return ResourceManager.GetString("Exception_DeplacementTeteX", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Erreur lors de l&apos;ouverture du fichier d&apos;Eta, Etape: \n{0}.
        /// </summary>
        public static string Exception_ErrOuvFicEta {
            get {
                return ResourceManager.GetString("Exception_ErrOuvFicEta", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le système a détecté un fichier de calibration corrompu, merci de prendre contact avec le fabricant!\n{0}.
        /// </summary>
        public static string Exception_ForFicCalInc {
            get {
                return ResourceManager.GetString("Exception_ForFicCalInc", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Nombre de PEAKS &gt; 1 = {0} Laser = {1}.
        /// </summary>
        public static string Exception_HighOptNoise {
            get {
                return ResourceManager.GetString("Exception_HighOptNoise", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à erreur de transfert avec le device.
        /// </summary>
        public static string Exception_IntDepUti {
            get {
                return ResourceManager.GetString("Exception_IntDepUti", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à le device ne repond pas.
        /// </summary>
        public static string Exception_LeDevNeRepPas {
            get {
                return ResourceManager.GetString("Exception_LeDevNeRepPas", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le système a détecté un fichier de configuration corrompu, merci de prendre contact avec le fabricant!\n{0}.
        /// </summary>
        public static string Exception_LeForFicConInc {
            get {
                return ResourceManager.GetString("Exception_LeForFicConInc", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Nap trop élevé=Ana : {0}(ref : {1}).
        /// </summary>
        public static string Exception_NapPasTro {
            get {
                return ResourceManager.GetString("Exception_NapPasTro", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Position hors de la zone de déplacement autorisée !.
        /// </summary>
        public static string Exception_PosHorsLimite {
            get {
                return ResourceManager.GetString("Exception_PosHorsLimite", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Positon d&apos;un moteur directionel en flag d&apos;inversion Val={0}.
        /// </summary>
        public static string Exception_PosMotInv {
            get {
                return ResourceManager.GetString("Exception_PosMotInv", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à probleme semblable par rapport à l&apos;axe eta.
        /// </summary>
        public static string Exception_ProAxeEta {
            get {
                return ResourceManager.GetString("Exception_ProAxeEta", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à proleme similaire concernant le déplacement à droite/gauche.
        /// </summary>
        public static string Exception_ProLorDep {
            get {
                return ResourceManager.GetString("Exception_ProLorDep", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à La Projection est trop proche ou trop bas.
        /// </summary>
        public static string Exception_ScanImpossible {
            get {
                return ResourceManager.GetString("Exception_ScanImpossible", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Type de tete non definie.
        /// </summary>
        public static string Exception_TetNonDef {
            get {
                return ResourceManager.GetString("Exception_TetNonDef", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à opération interdite : Il manque des composants hardware pour pouvoir realiser cette opération.
        /// </summary>
        public static string Exception_TiltOrRotImpossible {
            get {
                return ResourceManager.GetString("Exception_TiltOrRotImpossible", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à La configuration de la source TPS {0} est incorrecte.
        /// </summary>
        public static string Exception_TpsConfig {
            get {
                return ResourceManager.GetString("Exception_TpsConfig", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à La source TPS n'a pas de nom.
        /// </summary>
        public static string Exception_TpsConfigName {
            get {
                return ResourceManager.GetString("Exception_TpsConfigName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impossible de lister les fichiers de la source TPS : {0}.
        /// </summary>
        public static string Exception_TpsGetFileList {
            get {
                return ResourceManager.GetString("Exception_TpsGetFileList", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impossible de lire le fichier {0} : {1}.
        /// </summary>
        public static string Exception_TpsRetrieveFile {
            get {
                return ResourceManager.GetString("Exception_TpsRetrieveFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impossible de determiner le type moteur du laser : {0}.
        /// </summary>
        public static string Exception_TypMotNonSup {
            get {
                return ResourceManager.GetString("Exception_TypMotNonSup", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à le type de tete {0} n&apos;est pas correcte.
        /// </summary>
        public static string Exception_TypTetNonSup {
            get {
                return ResourceManager.GetString("Exception_TypTetNonSup", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impossible de déterminer dans quel cellule se trouve le laser : {0}.
        /// </summary>
        public static string Exception_XImpossible {
            get {
                return ResourceManager.GetString("Exception_XImpossible", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le bus est débranché, redémarrer l&apos;application..
        /// </summary>
        public static string Fatal_busunplugged {
            get {
                return ResourceManager.GetString("Fatal_busunplugged", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à au moins l&apos;un des axes est hors ligne.
        /// </summary>
        public static string Journal_AtLeastOneAxisOffLine {
            get {
                return ResourceManager.GetString("Journal_AtLeastOneAxisOffLine", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Position atteinte.
        /// </summary>
        public static string Journal_DeplacementTete {
            get {
                return ResourceManager.GetString("Journal_DeplacementTete", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à {0} Erreur de positionnement...!.
        /// </summary>
        public static string Journal_PositionTeteErreur {
            get {
                return ResourceManager.GetString("Journal_PositionTeteErreur", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une objet de type System.Drawing.Bitmap.
        /// </summary>
        public static System.Drawing.Bitmap Logo {
            get {
                object obj = ResourceManager.GetObject("Logo", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le fichier de phantom n&apos;est pas correct..
        /// </summary>
        public static string PhantomFileCorrupted {
            get {
                return ResourceManager.GetString("PhantomFileCorrupted", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Etalonneur.
        /// </summary>
        public static string TagSys_Etalonneur {
            get {
                return ResourceManager.GetString("TagSys_Etalonneur", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Frontaltal droit.
        /// </summary>
        public static string TagSys_FroDro {
            get {
                return ResourceManager.GetString("TagSys_FroDro", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Frontaltal gauche.
        /// </summary>
        public static string TagSys_FroGau {
            get {
                return ResourceManager.GetString("TagSys_FroGau", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sagittal.
        /// </summary>
        public static string TagSys_Sag {
            get {
                return ResourceManager.GetString("TagSys_Sag", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tibial.
        /// </summary>
        public static string TagSys_Tib {
            get {
                return ResourceManager.GetString("TagSys_Tib", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Transaxial droit.
        /// </summary>
        public static string TagSys_TraDro {
            get {
                return ResourceManager.GetString("TagSys_TraDro", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Transaxial gauche.
        /// </summary>
        public static string TagSys_TraGau {
            get {
                return ResourceManager.GetString("TagSys_TraGau", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Etalonneur.
        /// </summary>
        public static string TagSysM_Etalonneur {
            get {
                return ResourceManager.GetString("TagSysM_Etalonneur", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Latéral droit, laser horizontal.
        /// </summary>
        public static string TagSysM_LatDroH {
            get {
                return ResourceManager.GetString("TagSysM_LatDroH", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Latéral droit, laser vertical.
        /// </summary>
        public static string TagSysM_LatDroV {
            get {
                return ResourceManager.GetString("TagSysM_LatDroV", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Latéral gauche, laser horizontal.
        /// </summary>
        public static string TagSysM_LatGauH {
            get {
                return ResourceManager.GetString("TagSysM_LatGauH", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Latéral gauche, laser vertical.
        /// </summary>
        public static string TagSysM_LatGauV {
            get {
                return ResourceManager.GetString("TagSysM_LatGauV", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Plafonnier Sol, laser horizontal.
        /// </summary>
        public static string TagSysM_PlafonnierH {
            get {
                return ResourceManager.GetString("TagSysM_PlafonnierH", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Plafonnier Mur, laser vertical.
        /// </summary>
        public static string TagSysM_PlafonnierV {
            get {
                return ResourceManager.GetString("TagSysM_PlafonnierV", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sagittal.
        /// </summary>
        public static string TagSysM_Sag {
            get {
                return ResourceManager.GetString("TagSysM_Sag", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Tibial/Fémoral.
        /// </summary>
        public static string TagSysM_Tib {
            get {
                return ResourceManager.GetString("TagSysM_Tib", resourceCulture);
            }
        }
    }
}
