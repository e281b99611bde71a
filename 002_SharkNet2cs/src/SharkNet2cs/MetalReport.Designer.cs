namespace SharkNet2cs {
    using System;
    
    
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    // Written by hand in the pattern of the StronglyTypedResourceBuilder; the texts are in MetalReport.resx.
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class MetalReport {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal MetalReport() {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("SharkNet2cs.MetalReport", typeof(MetalReport).Assembly);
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
        ///   Looks up a localized string similar to Amplitude.
        /// </summary>
        internal static string Amplitude {
            get {
                return ResourceManager.GetString("Amplitude", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Amplitude of the metal events.
        /// </summary>
        internal static string AmplitudeMetalEventsTitle {
            get {
                return ResourceManager.GetString("AmplitudeMetalEventsTitle", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Batch.
        /// </summary>
        internal static string Batch {
            get {
                return ResourceManager.GetString("Batch", resourceCulture);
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
        ///   Looks up a localized string similar to Metal counter.
        /// </summary>
        internal static string MetalCounter {
            get {
                return ResourceManager.GetString("MetalCounter", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Metal ID.
        /// </summary>
        internal static string MetalID {
            get {
                return ResourceManager.GetString("MetalID", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Metal report.
        /// </summary>
        internal static string MetalReportTitle {
            get {
                return ResourceManager.GetString("MetalReportTitle", resourceCulture);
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
        ///   Looks up a localized string similar to Phase.
        /// </summary>
        internal static string Phase {
            get {
                return ResourceManager.GetString("Phase", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Position [m].
        /// </summary>
        internal static string Position {
            get {
                return ResourceManager.GetString("Position", resourceCulture);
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
        ///   Looks up a localized string similar to Product counter.
        /// </summary>
        internal static string ProductCounter {
            get {
                return ResourceManager.GetString("ProductCounter", resourceCulture);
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
        ///   Looks up a localized string similar to Time interval.
        /// </summary>
        internal static string TimeInterval {
            get {
                return ResourceManager.GetString("TimeInterval", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Total number of metal events.
        /// </summary>
        internal static string TotalNumberMetalEvents {
            get {
                return ResourceManager.GetString("TotalNumberMetalEvents", resourceCulture);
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
