// ResourceDictionaryManager, used by 031 and 132: a window's style dictionaries, the default and the customer's, read
// from their XAML files in the given folder.
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Windows;
using System.Windows.Markup;

namespace ZALDETIA.CommonLibrary.WPF
{
    public static class ResourceDictionaryManager
    {
        /// <summary>
        /// The dictionaries of the files that exist, in the order given (a later one overrides an earlier one once
        /// merged); null when none exists.
        /// </summary>
        public static Collection<ResourceDictionary> GetMergedResourceDictionaries(string folder, List<string> fileNames)
        {
            Collection<ResourceDictionary> dictionaries = new Collection<ResourceDictionary>();
            foreach (string fileName in fileNames)
            {
                string path = Path.Combine(folder, fileName);
                if (File.Exists(path))
                {
                    using (FileStream stream = File.OpenRead(path))
                    {
                        dictionaries.Add((ResourceDictionary)XamlReader.Load(stream));
                    }
                }
            }
            return dictionaries.Count > 0 ? dictionaries : null;
        }
    }
}
