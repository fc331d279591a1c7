/*
 * Loads lookup tables from files under the application instance's tables folder, and reads one
 * value out of certificates. Semicolon-separated .jv files become a string grid. chargerTable
 * turns that grid into Role entries, and getCorrespondanceSecteur searches one such grid cached in
 * correspSecteurActivite. XML value-set files become either Role arrays or a code-to-value
 * dictionary. getSavoirFaireCertificat pulls characters out of a certificate extension by byte
 * offset.
 */
using System.Collections.Generic;
using System.Xml;
using System.Security.Cryptography.X509Certificates;
using System.IO;
using System.Text;
using System;

namespace DMPLibrary.Tools {
    public static class Tables {

        /// <summary>
        /// Filled lazily by getCorrespondanceSecteur on first use and then kept; it stays null if
        /// loading failed, so the next call retries.
        /// </summary>
        public static string[,] correspSecteurActivite;

        public static string getSavoirFaireCertificat(X509Certificate2 certificate) {
            string savoirFaire = "";

            for (short nCompte = 0; nCompte <= certificate.Extensions.Count - 1; nCompte++) {

                X509Extension ext = certificate.Extensions[nCompte];

                // Every matching extension is appended, so two of them concatenate; none yields an
                // empty string.
                if (ext.Oid.Value == "1.2.250.1.71.4.2.5") {
                    // Byte 3 holds the character count and the characters start at byte 4: a count
                    // of 5 copies RawData[4] to RawData[8], each byte cast to a char.
                    short taille = ext.RawData[3];
                    for (short i = 0; i <= taille - 1; i++) {
                        savoirFaire = savoirFaire + ((char)ext.RawData[i + 4]).ToString();
                    }
                }
            }

            return savoirFaire;
        }

        public static Dictionary<string, string> chargerTableMap_xml(string table) {

            XmlDocument document = new XmlDocument();
            string chemin = CommonServices.cheminInstanceApplication + "/tables/" + table;
            document.Load(chemin);

            XmlNodeList valueSets = document.DocumentElement.GetElementsByTagName("ValueSet");

            Dictionary<string, string> inverseMapping = new Dictionary<string, string>();

            foreach (XmlNode valueSet in valueSets) {
                foreach (XmlNode ele in valueSet.ChildNodes) {
                    if (ele.LocalName == "MappedConceptList") {
                        foreach (XmlNode mappedConceptList in ele.ChildNodes) {
                            if (mappedConceptList.LocalName == "MappedConcept") {
                                string code = "";
                                string displayName = "";

                                foreach (XmlNode concept in mappedConceptList.ChildNodes) {
                                    if (concept.LocalName == "Concept") {
                                        // The first Concept's code becomes the key and each later
                                        // Concept's code overwrites the value, so with three
                                        // Concepts the third wins; a MappedConcept with no Concept
                                        // adds an empty key.
                                        if (code == "") {
                                            code = concept.Attributes["code"].Value;
                                        } else {
                                            displayName = concept.Attributes["code"].Value;
                                        }
                                    }
                                }
                                // Dictionary.Add throws ArgumentException on a code repeated
                                // anywhere in the file; a Concept lacking the attribute throws
                                // NullReferenceException.
                                inverseMapping.Add(code, displayName);
                            }
                        }

                    }

                    if (ele.LocalName == "ConceptList") {
                        foreach (XmlNode code in ele.ChildNodes) {
                            if (code.LocalName == "Concept") {
                                inverseMapping.Add(code.Attributes["code"].Value, code.Attributes["displayName"].Value);
                            }
                        }

                    }
                }
            }

            return inverseMapping;

        }

        public static DMPLibrary.VIHF.Role[] chargerTableBase_xml(string table) {

            XmlDocument document = new XmlDocument();
            string chemin = CommonServices.cheminInstanceApplication + "/tables/" + table;
            // A missing file returns null here, whereas chargerTableMap_xml lets Load throw.
            if (!File.Exists(chemin)) {
                return null;
            }

            document.Load(chemin);

            XmlNodeList valueSets = document.DocumentElement.GetElementsByTagName("ValueSet");

            List<VIHF.Role> roles = new List<VIHF.Role>();

            foreach (XmlNode valueSet in valueSets) {
                foreach (XmlNode ele in valueSet.ChildNodes) {
                    // Only ConceptList entries are read; MappedConceptList sections are ignored.
                    if (ele.LocalName == "ConceptList") {
                        foreach (XmlNode code in ele.ChildNodes) {
                            if (code.LocalName == "Concept") {
                                VIHF.Role role = new VIHF.Role();
                                role.code = code.Attributes["code"].Value;
                                role.codeSystem = code.Attributes["codeSystem"].Value;
                                role.displayName = code.Attributes["displayName"].Value;

                                roles.Add(role);
                            }
                        }

                    }
                }
            }

            return roles.ToArray();

        }

        public static string getCorrespondanceSecteur(string type) {
            try {
                if (correspSecteurActivite == null) {
                    // Loaded once; any read exception leaves the field null and returns an empty
                    // string.
                    correspSecteurActivite = chargerTableBase_jv("ASIP-SANTE_X02_20120412.tab");

                    if (correspSecteurActivite == null)
                        return "";
                }

            }
            catch (Exception) {
                return "";

            }

            for (int i = 0; i <= correspSecteurActivite.GetLength(0) - 1; i++) {
                // Column 1 is matched and column 2 returned; no match gives an empty string.
                if (type == correspSecteurActivite[i, 1]) {
                    return correspSecteurActivite[i, 2];

                }
            }

            return "";

        }

        public static string[,] chargerTableBase_jv(string table) {

            string chemin = CommonServices.cheminInstanceApplication + "/tables/" + table;
            FileStream fs = File.Open(chemin, FileMode.Open, FileAccess.Read);

            byte[] fichier = StreamUtil.GetBytesFromStream(fs);

            fs.Close();

            string texte;

            // I need to check for EF-BB-BF at the beginning of file 
            if ((fichier[0] == 0xEF) & (fichier[1] == 0xBB) & (fichier[2] == 0xBF)) {
                // A UTF-8 byte order mark is dropped before decoding; files without one are read
                // as ISO-8859-1. The check needs at least three bytes in the file.
                texte = Encoding.UTF8.GetString(fichier, 3, fichier.Length - 3);
            } else {
                texte = Encoding.GetEncoding("iso8859-1").GetString(fichier);
            }

            char sep = Convert.ToChar(10);
            // Lines are split on LF only; a trailing CR is removed from the last column below, and
            // a file ending in a newline gives a final empty line.
            string[] ligs = texte.Split(sep);

            sep = ';';
            string[] cols = ligs[0].Split(sep);

            // The grid is one row and one column larger than needed, and its width comes from the
            // first line only. For "A;B;C\r\nD;E;F\r\n" it is 4 by 4: rows 0 and 1 are filled, row
            // 2 holds "", and row 3 and column 3 stay null. A later line with two or more extra
            // fields throws.
            string[,] tab = new string[ligs.Length + 1, cols.Length + 1];


            int i;
            for (i = 0; i <= (ligs.Length - 1); i++) {
                cols = ligs[i].Split(sep);

                for (short j = 0; j <= cols.Length - 1; j++) {
                    string val = cols[j];

                    if (j == cols.Length - 1 && val.Length > 0) {
                        if (val[val.Length - 1].ToString() == "\r") {
                            val = val.Remove(val.Length - 1, 1);
                        }
                    }

                    tab[i, j] = val;
                }
            }

            return tab;

        }


        public static DMPLibrary.VIHF.Role[] chargerTable(string table) {

            // The comparison is case-sensitive, so ".JV" or ".XML" falls through to return null.
            if (Path.GetExtension(table) == ".jv") {

                string[,] t = chargerTableBase_jv(table);

                // The extra slot and rows whose first column is empty stay null, and FindAll drops
                // them.
                DMPLibrary.VIHF.Role[] allroles = new DMPLibrary.VIHF.Role[t.GetLength(0) + 1];


                for (int i = 0; i <= t.GetLength(0) - 1; i++) {
                    if (!string.IsNullOrEmpty(t[i, 0])) {
                        allroles[i] = new DMPLibrary.VIHF.Role();
                        // Columns 0, 1 and 2 map to codeSystem, code and displayName.
                        allroles[i].codeSystem = t[i, 0];
                        allroles[i].code = t[i, 1];
                        allroles[i].displayName = t[i, 2];

                    }
                }

                return Array.FindAll(allroles, r => r != null);
            } else if (Path.GetExtension(table) == ".xml") {
                return chargerTableBase_xml(table);
            }
            return null;

        }

    }

}
