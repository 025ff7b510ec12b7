using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Security;
using System.Threading;
using Extreme.Mathematics;

namespace Extreme
{
    /// <summary>
    /// Manages custom math implementations.
    /// </summary>

    public static class ProviderManager
    {
        /// <summary>
        /// This environment variable points to the location of native math libraries.
        /// </summary>

        private const string LibraryPathVariable = "XO_LIBRARY_PATH";
        /// <summary>
        /// Non-generic providers, each created once; a type already in the list is never added
        /// again.
        /// </summary>
        private static List<ImplementationProvider> providers;
        /// <summary>
        /// Open generic provider types. They are closed over a type argument only when
        /// implementations of that type are requested.
        /// </summary>
        private static List<Type> genericProviderTypes;
        /// <summary>
        /// Set once the initial scan has completed.
        /// </summary>
        private static volatile bool providersLoaded;
        /// <summary>
        /// Set to 1 once the AssemblyLoad handler has been attached.
        /// </summary>
        private static int assemblyLoadAttached;

        /// <summary>
        /// Loads custom math providers from the specified assembly.
        /// </summary>
        /// <param name="assembly">
        /// The assembly to search for <c>ImplementationProviderAttribute</c> attributes.
        /// </param>
        /// <remarks>
        /// This method looks for custom math providers declared in the specified assembly.
        ///  Custom math providers are classes that derive from
        /// <see cref="ImplementationProvider" /> and that are annotated
        /// with <c>ImplementationProviderAttribute</c> attributes.
        /// </remarks>
        private static void LoadProviders(Assembly assembly)
        {
            try
            {
                // Assemblies whose full name ends with this token are skipped without reading
                // their attributes.
                if (assembly.FullName.EndsWith("b03f5f7f11d50a3a"))
                {
                    return;
                }

                // Only attributes declared on the assembly itself are read. A provider type only
                // takes part if it is named by such an attribute.
                object[] attributes = assembly.GetCustomAttributes(typeof(ImplementationProviderAttribute),
                                                             false);
                foreach (ImplementationProviderAttribute attribute in attributes)
                {
                    // The same assembly can be seen more than once: during the initial scan, from
                    // the AssemblyLoad event, and from LoadFrom. These checks keep each provider
                    // type registered once.
                    if (providers.Any((provider) => provider.GetType() == attribute.ProviderType))
                    {
                        continue;
                    }

                    if (genericProviderTypes.Contains(attribute.ProviderType))
                    {
                        continue;
                    }
                    // An open generic type cannot be instantiated here. It is stored and closed
                    // later in GetAllImplementations.
                    if (attribute.ProviderType.IsGenericTypeDefinition)
                    {
                        genericProviderTypes.Add(attribute.ProviderType);
                    }
                    else
                    {
                        // The provider type needs a public parameterless constructor. If creating
                        // it throws, the exception is caught below and the remaining attributes of
                        // this assembly are not processed.
                        providers.Add((ImplementationProvider)Activator.CreateInstance(attribute.ProviderType));
                    }
                }
            }
            catch (Exception x)
            {
                // A bad provider assembly must not stop the scan of the other assemblies, so the
                // error is only written to the console.
                Console.WriteLine(x.Message);
            }
        }

        /// <summary>
        /// Loads custom implementations from all assemblies that have been loaded into the 
        /// application space.
        /// </summary>

        internal static void EnsureProvidersLoaded()
        {
            // CompareExchange makes every thread end up using the same list instance, even when
            // several threads get here at once.
            if (providers == null)
                Interlocked.CompareExchange(ref providers, new List<ImplementationProvider>(), null);
            if (genericProviderTypes == null)
                Interlocked.CompareExchange(ref genericProviderTypes, new List<Type>(), null);

            // Note: re-reading providers after lock!
            //       Another thread may have executed this code while current thread
            //       was waiting for lock to become available.

            if (!providersLoaded)
            {
                // The count is checked again inside the lock so that only one thread runs the
                // scan.
                lock (providers)
                {
                    if (providers.Count == 0)
                    {
                        // When auto-loading is off, only the providers declared by this library's
                        // own assembly are registered.
                        if (CoreImplementations.AutoLoadCustomProviders)
                        {
                            Assembly[] assemblies = AppDomain.CurrentDomain.GetAssemblies();
                            foreach (Assembly assembly in assemblies)
                            {
                                LoadProviders(assembly);
                            }
                        }
                        else
                        {
                            LoadProviders(Assembly.GetExecutingAssembly());
                        }

                        if (CoreImplementations.AutoLoadNativeProviders)
                        {
                            // Native providers are looked up by a file-name pattern across several
                            // folders (see LoadProviders(string)).
                            LoadProviders(CoreImplementations.NativeProviderBaseName);
                        }
                    }
                    providersLoaded = true;
                }
            }

            try
            {
                // After this, assemblies loaded later are scanned as they arrive. The handler is
                // attached only on the first call.
                if (Interlocked.Exchange(ref assemblyLoadAttached, 1) == 0)
                    AppDomain.CurrentDomain.AssemblyLoad += AssemblyLoaded;
            }
            catch (SecurityException)
            {
                // It is OK to continue if we do not have full trust.
                // However, all assemblies that are provider assemblies must then be loaded into memory manually.
            }
        }

        private static void AssemblyLoaded(object sender, AssemblyLoadEventArgs args)
        {
            lock (providers)
            {
                LoadProviders(args.LoadedAssembly);
            }
        }

        /// <summary>
        /// Loads the implementations from the first assembly that matches a specific pattern.
        /// </summary>
        /// <param name="path">
        /// A pattern that may contain the argument <c>{0}</c> that will be replaced
        /// by <c>x86</c>, <c>x64</c> or <c>MSIL</c>, depending on the size of a pointer
        /// in the current process.
        /// </param>
        /// <exception cref="FormatException">
        /// <paramref name="path" /> is invalid.
        /// </exception>
        /// <remarks>
        /// <para>
        /// The method first looks for the assembly file relative to the current directory,
        /// and then in a sub-directory named <c>x86</c>, <c>x64</c> or <c>MSIL</c>, depending
        /// on the size of a pointer in the current process.
        /// </para>
        /// <para>
        /// Next, the method checks the directory set with the <see cref="CoreImplementations" /> 
        /// property 
        /// <see cref="CoreImplementations.NativeProviderPath">NativeProviderPath</see>
        /// and its platform sub-directory, if that directory is set.
        /// Then it checks the directory set by the environment variable
        /// <c>XO_LIBRARY_PATH</c> and its platform sub-directory, if that variable is set.
        /// Finally, the method tries to load the assembly by name.
        /// </para>
        /// </remarks>
        internal static void LoadProviders(string path)
        {
            // With no pattern there is nothing to look for, so this returns silently.
            if (string.IsNullOrEmpty(path))
            {
                return;
            }

            string architecture = "MSIL";
            // The pointer size selects the platform folder: 4 bytes gives x86, 8 bytes gives x64,
            // and any other size keeps MSIL.
            if (IntPtr.Size == 4)
                architecture = "x86";
            else if (IntPtr.Size == 8)
                architecture = "x64";

            // For bundled providers, the user can specify the 
            // path to the directory where the native providers are located.

            string fileName = string.Empty;
            // The {0} in the pattern is replaced by the platform name. For example, "Foo.{0}" in a
            // 64-bit process becomes "Foo.x64". A malformed pattern throws FormatException here.
            fileName = string.Format(path, architecture);

            var directory = string.Empty;
            Assembly assembly = null;

            // Attempts run in pairs of base folder and platform subfolder: 0/1 the current
            // directory, 2/3 NativeProviderPath, 4/5 the environment variable. Attempt 6 loads by
            // assembly name.
            for (int attempt = 0; attempt < 7; ++attempt)
            {
                switch (attempt)
                {
                    case 0:
                        directory = string.Empty;
                        break;
                    case 2:
                        directory = CoreImplementations.NativeProviderPath;
                        // When the folder is not set, the extra ++attempt and the loop increment
                        // together skip both this attempt and its platform subfolder, so 2 goes on
                        // to 4.
                        if (string.IsNullOrEmpty(directory))
                        {
                            ++attempt;
                            continue;
                        }

                        // A trailing backslash is added so that the file name can be appended
                        // directly.
                        if (!directory.EndsWith("\\")) directory += "\\";
                        break;
                    case 4:
                        directory = Environment.GetEnvironmentVariable(LibraryPathVariable);
                        if (string.IsNullOrEmpty(directory))
                        {
                            ++attempt;
                            continue;
                        }

                        if (!directory.EndsWith("\\")) directory += "\\";
                        break;
                    case 1:
                    case 3:
                    case 5:
                        // Odd attempts reuse the folder from the attempt just before. For example,
                        // attempt 1 tries "x64\Foo.x64.dll" relative to the current directory.
                        directory = directory + architecture + "\\";
                        break;
                }

                string filePath = directory + fileName + ".dll";
                try
                {
                    if (attempt != 6)
                    {
                        // LoadFrom resolves a relative path against the current directory.
                        assembly = Assembly.LoadFrom(filePath);
                    }
                    else
                    {
                        assembly = Assembly.Load(fileName);
                    }
                }
                catch (Exception)
                {
                }

                // The first assembly that loads ends the search. Later locations are not tried,
                // even if that assembly declares no providers.
                if (!ReferenceEquals(assembly, null))
                {
                    LoadProviders(assembly);
                    break;
                }
            }
            return;
        }

        /// <summary>
        /// Registers a math provider.
        /// </summary>
        /// <param name="provider">The math provider to register.</param>
        /// <remarks>
        /// Math providers whose assemblies are annotated with the 
        /// <see cref="Extreme.ImplementationProviderAttribute" /> attribute are automatically
        /// registered during run-time. This method is useful for math providers whose
        /// assembly are not annotated.
        /// </remarks>
        public static void RegisterProvider(ImplementationProvider provider)
        {
            EnsureProvidersLoaded();
            lock (providers)
            {
                if (providers.Any((prov) => prov.GetType() == provider.GetType()))
                {
                    return;
                }
                providers.Add(provider);
            }
        }

        /// <summary>
        /// Returns all implementations of the specified type that are available in this AppDomain.
        /// </summary>
        /// <typeparam name="T">
        /// <see cref="IImplementation" />-derived type whose implementations to return.
        /// </typeparam>
        /// <returns>
        /// All implementations of the specified type which can be found in this AppDomain.
        /// </returns>
        public static IList<T> GetAllImplementations<T>()
        {
            EnsureProvidersLoaded();

            List<T> implementations = new List<T>();

            // First, instantiate all generic type providers with the type argument of T.

            lock (providers)
            {
                foreach (Type providerType in genericProviderTypes)
                {
                    // Only the first generic argument of T is used. A non-generic T skips all generic
                    // providers.
                    Type[] typeArguments = typeof(T).GetGenericArguments();
                    if (typeArguments.Length == 0)
                    {
                        continue;
                    }
                    Type typeArgument = typeArguments[0];
                    Type constructedType = providerType.MakeGenericType(typeof(T).GetGenericArguments()[0]);
                    // Newly closed providers are added to the shared list, so they are created only on
                    // the first request for this T.
                    if (!providers.Any((provider) => provider.GetType() == constructedType)) providers.Add((ImplementationProvider)Activator.CreateInstance(constructedType));
                    // When the argument is Complex<X>, the provider is also closed over X. This makes
                    // both complex and real providers available.
                    if (!(typeArgument.IsGenericType && typeArgument.GetGenericTypeDefinition() == typeof(Complex<>)))
                    {
                        continue;
                    }

                    constructedType = providerType.MakeGenericType(typeArgument.GetGenericArguments()[0]);
                    if (!providers.Any((provider) => provider.GetType() == constructedType)) providers.Add((ImplementationProvider)Activator.CreateInstance(constructedType));
                }

                foreach (ImplementationProvider provider in providers)
                {
                    // A provider may return null when it has nothing for T; that is treated the same
                    // as an empty sequence.
                    IEnumerable<T> providerImplementations = provider.GetAllImplementations<T>();
                    if (providerImplementations != null)
                        implementations.AddRange(providerImplementations);
                }
            }
            return implementations;
        }
    }
}
