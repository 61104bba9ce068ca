namespace SearchScreens.Properties {
    
    
    /// <summary>
    /// The user's saved layout of the item grid: one "displayIndex,width,columnIndex" string per
    /// column, or null until one is saved.
    /// </summary>
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {
        
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));
        
        public static Settings Default {
            get {
                return defaultInstance;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        public global::System.Collections.Specialized.StringCollection ItemsGridSettings {
            get {
                return ((global::System.Collections.Specialized.StringCollection)(this["ItemsGridSettings"]));
            }
            set {
                this["ItemsGridSettings"] = value;
            }
        }
    }
}
