/*
 * Holds one named map variable, its name, value, source, variable type, field alias and an extra
 * value, and prints each with SettingsName as a prefix.
 */
using System;

namespace LANVARIO.Map.Entities
{
    public class LegacyMapVar : IDisposable
    {
        public string SettingsName { get; set; }
        public string VarName { get; set; }
        public string VarValue { get; set; }
        public string VarSource { get; set; }
        /// <summary>
        /// Prints by enum member name through ToString.
        /// </summary>
        public LegacyVariableType VarType { get; set; }
        public string FieldAlias { get; set; }
        public string VarValueExtra { get; set; }

        /// <summary>
        /// Writes nothing when SettingsName is null or empty; e.g. SettingsName Var1 with VarName
        /// Income prints Var1_VarName=Income, and null string values print as empty text after the
        /// equals sign.
        /// </summary>
        public void DebugSettings()
        {
            if (string.IsNullOrEmpty(SettingsName))
            {
                return;
            }

            Console.WriteLine("");
            Console.WriteLine(">>>>> MapVar Settings <<<<<");
            Console.WriteLine(SettingsName + "_VarName=" + VarName);
            Console.WriteLine(SettingsName + "_VarValue=" + VarValue);
            Console.WriteLine(SettingsName + "_VarSource=" + VarSource);
            Console.WriteLine(SettingsName + "_VarType=" + VarType.ToString());
            Console.WriteLine(SettingsName + "_FieldAlias=" + FieldAlias);
            Console.WriteLine(SettingsName + "_VarValueExtra=" + VarValueExtra);
        }

        private bool disposed = false;

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            this.disposed = true;
        }
    }

}
