namespace SharkNet2cs {
    using System;
    
    
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    // Written by hand in the pattern of the StronglyTypedResourceBuilder; the texts are in ParameterReport.resx.
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class ParameterReport {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal ParameterReport() {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("SharkNet2cs.ParameterReport", typeof(ParameterReport).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Overrides the current thread's CurrentUICulture property for all
        ///   resource lookups using this strongly typed resource class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to All units.
        /// </summary>
        internal static string AllUnits {
            get {
                return ResourceManager.GetString("AllUnits", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Global parameters.
        /// </summary>
        internal static string GlobalParameters {
            get {
                return ResourceManager.GetString("GlobalParameters", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Group.
        /// </summary>
        internal static string Group {
            get {
                return ResourceManager.GetString("Group", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Page.
        /// </summary>
        internal static string Page {
            get {
                return ResourceManager.GetString("Page", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Parameter.
        /// </summary>
        internal static string ParameterName {
            get {
                return ResourceManager.GetString("ParameterName", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Parameter sheet.
        /// </summary>
        internal static string ParameterReportTitle {
            get {
                return ResourceManager.GetString("ParameterReportTitle", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Settings at.
        /// </summary>
        internal static string ParameterSettingsTime {
            get {
                return ResourceManager.GetString("ParameterSettingsTime", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Value.
        /// </summary>
        internal static string ParameterValue {
            get {
                return ResourceManager.GetString("ParameterValue", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Print date.
        /// </summary>
        internal static string PrintDate {
            get {
                return ResourceManager.GetString("PrintDate", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Product parameters.
        /// </summary>
        internal static string ProductParameters {
            get {
                return ResourceManager.GetString("ProductParameters", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Unit.
        /// </summary>
        internal static string SharknetUnitNr {
            get {
                return ResourceManager.GetString("SharknetUnitNr", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Software version.
        /// </summary>
        internal static string SoftwareVersion {
            get {
                return ResourceManager.GetString("SoftwareVersion", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Device no..
        /// </summary>
        internal static string txtDeviceNr {
            get {
                return ResourceManager.GetString("txtDeviceNr", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to ID.
        /// </summary>
        internal static string txtIDString {
            get {
                return ResourceManager.GetString("txtIDString", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to IP address.
        /// </summary>
        internal static string txtIPAddress {
            get {
                return ResourceManager.GetString("txtIPAddress", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to MAC address.
        /// </summary>
        internal static string txtMACAddress {
            get {
                return ResourceManager.GetString("txtMACAddress", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Module no..
        /// </summary>
        internal static string txtModuleNr {
            get {
                return ResourceManager.GetString("txtModuleNr", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Project no..
        /// </summary>
        internal static string txtProjectNr {
            get {
                return ResourceManager.GetString("txtProjectNr", resourceCulture);
            }
        }
    }
}
