namespace MidaTra.Properties {
    using System;
    
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Messages {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal Messages() {
        }
        
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("MidaTra.Properties.Messages", typeof(Messages).Assembly);
                }
                return resourceMan;
            }
        }
        
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Axe bloqué.
        /// </summary>
        internal static string AxisLocked {
            get {
                return ResourceManager.GetString("AxisLocked", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Centrage impossible.
        /// </summary>
        internal static string CenteringImpossible {
            get {
                return ResourceManager.GetString("CenteringImpossible", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Déplacement du moteur {0} hors course : position {1}.
        /// </summary>
        internal static string Exception_DeplacementMoteurHorsCourse {
            get {
                return ResourceManager.GetString("Exception_DeplacementMoteurHorsCourse", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Pas impossibles pour le moteur {0} : position {1}.
        /// </summary>
        internal static string Exception_MoteurStepsImpossible {
            get {
                return ResourceManager.GetString("Exception_MoteurStepsImpossible", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Balayage inopérant.
        /// </summary>
        internal static string InopScan {
            get {
                return ResourceManager.GetString("InopScan", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Pas de balayage en petit déplacement.
        /// </summary>
        internal static string NoScanOnSmall {
            get {
                return ResourceManager.GetString("NoScanOnSmall", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Opération annulée.
        /// </summary>
        internal static string Operationcancelled {
            get {
                return ResourceManager.GetString("Operationcancelled", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Capteur perdu.
        /// </summary>
        internal static string SensorLost {
            get {
                return ResourceManager.GetString("SensorLost", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Délai d'attente dépassé.
        /// </summary>
        internal static string Timeout {
            get {
                return ResourceManager.GetString("Timeout", resourceCulture);
            }
        }
    }
}
