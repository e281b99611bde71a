namespace SharkNet2cs {
    using System;
    
    
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    // Written by hand in the pattern of the StronglyTypedResourceBuilder; the texts are in IFSReport.resx.
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class IFSReport {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal IFSReport() {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("SharkNet2cs.IFSReport", typeof(IFSReport).Assembly);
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
        ///   Looks up a localized string similar to Date/time.
        /// </summary>
        internal static string DateTime {
            get {
                return ResourceManager.GetString("DateTime", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Event.
        /// </summary>
        internal static string EventText {
            get {
                return ResourceManager.GetString("EventText", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Failed PVS tests.
        /// </summary>
        internal static string FailedPVSTests {
            get {
                return ResourceManager.GetString("FailedPVSTests", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to IFS/HACCP report.
        /// </summary>
        internal static string IFSReportTitle {
            get {
                return ResourceManager.GetString("IFSReportTitle", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Metal detector.
        /// </summary>
        internal static string MetalDetector {
            get {
                return ResourceManager.GetString("MetalDetector", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Metal events.
        /// </summary>
        internal static string MetalEvents {
            get {
                return ResourceManager.GetString("MetalEvents", resourceCulture);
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
        ///   Looks up a localized string similar to Print date.
        /// </summary>
        internal static string PrintDate {
            get {
                return ResourceManager.GetString("PrintDate", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Product.
        /// </summary>
        internal static string ProductTitle {
            get {
                return ResourceManager.GetString("ProductTitle", resourceCulture);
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
        ///   Looks up a localized string similar to Successful PVS tests.
        /// </summary>
        internal static string SuccessfulPVSTests {
            get {
                return ResourceManager.GetString("SuccessfulPVSTests", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Time interval.
        /// </summary>
        internal static string TimeInterval {
            get {
                return ResourceManager.GetString("TimeInterval", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Total number of products.
        /// </summary>
        internal static string TotalNumberProducts {
            get {
                return ResourceManager.GetString("TotalNumberProducts", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Total PVS tests.
        /// </summary>
        internal static string TotalPVSTests {
            get {
                return ResourceManager.GetString("TotalPVSTests", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Unit no..
        /// </summary>
        internal static string UnitNr {
            get {
                return ResourceManager.GetString("UnitNr", resourceCulture);
            }
        }
    }
}
