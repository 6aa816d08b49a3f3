/*
 * Checks the message catalogue in two ways: by looking keys up through clsCommon.fcnGetMessage,
 * and by scanning the site's sources for every key passed to it. Lookup makes a domain based on
 * this test folder and passes the language and keys through its data. It runs LookupInDomain
 * there, returns the texts that callback leaves behind and unloads the domain. The scan collects
 * literal keys from each fcnGetMessage call and checks each one against en.resources and
 * vi.resources, read directly.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Resources;
using System.Text.RegularExpressions;
using CITAD.Common;
using Xunit;

namespace CITAD.Tests
{
    /// <summary>
    /// The site's message catalogue: Resources\en.resources and vi.resources, built into this
    /// folder by 013_CITAD/src/Web/Resources/Messages.targets and read by clsCommon.fcnGetMessage.
    /// </summary>
    public class MessagesTests
    {
        /// <summary>
        /// The test assembly's folder, where the Resources subfolder is built.
        /// </summary>
        private static readonly string m_strDir = Path.GetDirectoryName(typeof(MessagesTests).Assembly.Location);

        /// <summary>
        /// fcnGetMessage reads under the application's base directory, so the lookups run in a
        /// domain based on this folder, as the site runs in one based on its root.
        /// </summary>
        private static string[] Lookup(string i_strLanguage, params string[] i_arrKeys)
        {
            AppDomain domain = AppDomain.CreateDomain("MessagesTests", null, new AppDomainSetup { ApplicationBase = m_strDir });
            try
            {
                // Set before DoCallBack, because the callback reads the language and keys from its
                // own domain's data.
                domain.SetData("language", i_strLanguage);
                domain.SetData("keys", i_arrKeys);
                domain.DoCallBack(LookupInDomain);
                return (string[])domain.GetData("texts");
            }
            finally
            {
                // Runs also when the lookup throws, so no domain is left loaded.
                AppDomain.Unload(domain);
            }
        }

        private static void LookupInDomain()
        {
            AppDomain domain = AppDomain.CurrentDomain;
            string[] keys = (string[])domain.GetData("keys");
            string[] texts = new string[keys.Length];
            for (int i = 0; i < keys.Length; i++)
            {
                // Texts come back in the order of the keys, with null where fcnGetMessage finds
                // none.
                texts[i] = clsCommon.fcnGetMessage(keys[i], (string)domain.GetData("language"));
            }
            domain.SetData("texts", texts);
        }

        [Fact]
        public void KnownKeyGivesItsTextInEachLanguage()
        {
            Assert.Equal(new[] { "An error occurred. Please try again.", "Invalid date (dd/MM/yyyy)." }, Lookup("en-US", "MSG001", "VMSG20"));
            // The Vietnamese lookup passes lowercase vmsg20, so keys must match without regard to
            // case.
            Assert.Equal(new[] { "Có lỗi xảy ra. Hãy thử lại.", "Ngày không hợp lệ (dd/MM/yyyy)." }, Lookup("vi-VN", "MSG001", "vmsg20"));
        }

        [Fact]
        public void UnknownKeyGivesNullForThePagesOwnFallback()
        {
            // NhapLuyKe and InYeuCauTraSoat use their own text when the lookup gives null.
            string[] texts = Lookup("vi-VN", "NLK0003", "IGB0011", "NO_SUCH_KEY");
            Assert.Equal("Phải nhập đến ngày lũy kế.", texts[0]);
            // Only the presence of a text is checked for IGB0011.
            Assert.NotNull(texts[1]);
            Assert.Null(texts[2]);
        }

        [Fact]
        public void EveryKeyTheSiteCodeUsesHasATextInBothLanguages()
        {
            string root = m_strDir;
            while (!Directory.Exists(Path.Combine(root, "013_CITAD"))) root = Path.GetDirectoryName(root);
            // A key is a literal that opens the argument list or follows "?" or ":" (the pages pick
            // one of two keys), and is not the object of a call ("HR".Contains).
            Regex literal = new Regex("\"(\\w+)\"");
            // Ignores case as the lookup does, so MSG001 and msg001 count as one key.
            HashSet<string> keys = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            foreach (string part in new[] { "007_CITADCommon", "013_CITAD", "014_CITAD" })
            {
                foreach (string file in Directory.GetFiles(Path.Combine(root, part, "src"), "*.*", SearchOption.AllDirectories))
                {
                    // Only C# and Visual Basic sources are scanned.
                    if (!file.EndsWith(".cs") && !file.EndsWith(".vb")) continue;
                    string text = File.ReadAllText(file);
                    foreach (Match call in Regex.Matches(text, "fcnGetMessage\\s*\\("))
                    {
                        int start = call.Index + call.Length, end = start;
                        // Counts parentheses from just after fcnGetMessage(. The scan stops one
                        // past the matching ), which args therefore includes.
                        for (int depth = 1; end < text.Length && depth > 0; end++)
                        {
                            if (text[end] == '(') depth++;
                            else if (text[end] == ')') depth--;
                        }
                        string args = text.Substring(start, end - start);
                        foreach (Match m in literal.Matches(args))
                        {
                            string before = args.Substring(0, m.Index).TrimEnd();
                            string after = args.Substring(m.Index + m.Length).TrimStart();
                            // In fcnGetMessage(x ? "A" : "B", lang), both A and B are keys because
                            // they follow ? and :. A literal after a comma is not, and a literal
                            // followed by a dot, as in "HR".Contains, is dropped.
                            if ((before.Length == 0 || before.EndsWith("?") || before.EndsWith(":")) && !after.StartsWith("."))
                            {
                                keys.Add(m.Groups[1].Value);
                            }
                        }
                    }
                }
            }
            // Guards against a scan that finds almost nothing and so passes trivially.
            Assert.True(keys.Count > 400);
            foreach (string catalogue in new[] { "en", "vi" })
            {
                using (ResourceSet set = new ResourceSet(Path.Combine(m_strDir, "Resources", catalogue + ".resources")))
                {
                    List<string> missing = new List<string>();
                    foreach (string key in keys)
                    {
                        // Looks the key up ignoring case; a missing or empty text both count as
                        // missing.
                        if (string.IsNullOrEmpty(set.GetString(key, true))) missing.Add(key);
                    }
                    // Compared with an empty array, so a failure prints the missing keys.
                    Assert.Equal(new string[0], missing.ToArray());
                }
            }
        }
    }
}
