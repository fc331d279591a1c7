namespace DMPLibrary.VIHF
{
    /// <summary>A coded value of a nomenclature table: code, code system and label.</summary>
    public class Role
    {
        public string code;
        public string codeSystem;
        public string displayName;

        public Role()
        {
        }

        public Role(string code, string codeSystem, string displayName)
        {
            this.code = code;
            this.codeSystem = codeSystem;
            this.displayName = displayName;
        }
    }
}
