using System;
using System.Configuration;

namespace SharkNet2cs.Properties {

    // Mono's settings provider writes every user setting on Save, and one still at its default as an empty
    // value; read back, an empty value gives DateTime.MinValue (and "" for a string) instead of the default.
    internal sealed partial class Settings {

        public Settings() {
            // A setting still at its default is marked as set, so Mono writes out its value.
            this.SettingsSaving += (sender, e) => {
                foreach (SettingsPropertyValue value in this.PropertyValues) {
                    if (value.UsingDefaultValue) {
                        value.PropertyValue = value.PropertyValue;
                    }
                }
            };
            // An empty value is no date: such a setting, written so by an earlier run, takes its default.
            this.SettingsLoaded += (sender, e) => {
                foreach (SettingsPropertyValue value in this.PropertyValues) {
                    if (value.Property.PropertyType == typeof(DateTime) && "".Equals(value.SerializedValue)) {
                        value.PropertyValue = DateTime.Parse((string)value.Property.DefaultValue, System.Globalization.CultureInfo.InvariantCulture);
                    }
                }
            };
        }
    }
}
