/*
 * Loads assemblies the runtime cannot find on its own by looking for a matching .dll in a base
 * folder and then in its listed subfolders. Building either resolver subscribes it to the current
 * AppDomain's AssemblyResolve event, so the lookup runs for every later failed load. The subclass
 * only forwards to the base constructors.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.IO;

namespace WeltaRia
{
    public class WindowAndDoorConfiguratorAssemblyResolver
    {
        private string Path;
        private List<string> WorkingPaths;

        public WindowAndDoorConfiguratorAssemblyResolver(string Path) : this(Path, null)
        {
        }

        public WindowAndDoorConfiguratorAssemblyResolver(string Path, List<string> workingPaths)
        {
            this.Path = Path;
            WorkingPaths = workingPaths ?? new List<string>();
            // The handler stays registered for the AppDomain's lifetime, and each instance that is
            // built adds one more handler.
            AppDomain.CurrentDomain.AssemblyResolve += new ResolveEventHandler(CurrentDomain_AssemblyResolve);
        }

        private Assembly CurrentDomain_AssemblyResolve(object sender, ResolveEventArgs args)
        {
            string name = args.Name;
            int i = name.IndexOf(",");
            if (i >= 0)
            {
                name = name.Substring(0, i);
            }
            string path = System.IO.Path.Combine(Path, name + ".dll");
            if (File.Exists(path))
            {
                return Assembly.LoadFrom(path);
            }
            // Working paths are tried in list order, each combined with the base path, and the
            // first file that exists is loaded. Returning null tells the runtime that this handler
            // could not resolve the name.
            foreach (var p in WorkingPaths)
            {
                path = System.IO.Path.Combine(Path, p);
                path = System.IO.Path.Combine(path, name + ".dll");
                if (File.Exists(path))
                {
                    return Assembly.LoadFrom(path);
                }
            }
            return null;
        }
    }

    public class SunRoomConfiguratorAssemblyResolver : WindowAndDoorConfiguratorAssemblyResolver
    {
        public SunRoomConfiguratorAssemblyResolver(string Path) : base(Path){}
        public SunRoomConfiguratorAssemblyResolver(string Path, List<string> workingPaths) : base(Path, workingPaths){}
    }

}
