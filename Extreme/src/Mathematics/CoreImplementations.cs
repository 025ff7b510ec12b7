using System.Reflection;
using Extreme.Mathematics.Implementation;
using Extreme.Mathematics.SignalProcessing;
namespace Extreme.Mathematics {   
    /// <summary>
	/// Gives access to implementations of the supported features.
	/// </summary>
  	public static class CoreImplementations {
        /// <summary>
        /// These settings are plain static fields with no locking, so they are shared across all
        /// threads and the whole application domain.
        /// </summary>
        private static bool autoLoadNativeProviders = true;
        private static bool autoLoadCustomProviders = false;
        private static string nativeProviderPath = string.Empty;
        private static string nativeProviderBaseName = "Extreme.Numerics.Net35.{0}.Parallel";

        /// <summary>
        /// Gets or  sets a value indicating whether to automatically load an installed 
        /// native implementation for basic linear algebra and most 
        /// decomposition operations.
        /// </summary>
        /// <value>
        /// <see langword="true"/> if a native implementation should be loaded automatically 
        /// at runtime for basic linear algebra and decomposition operations; otherwise, <see langword="false"/>.
        /// The default value is <see langword="true"/>.
        /// </value>
        public static bool AutoLoadNativeProviders {
            get { return autoLoadNativeProviders; }
            set { autoLoadNativeProviders = value; }
        }

        /// <summary>
        /// Gets or  sets a value indicating whether to automatically load a
        /// native implementation from the currently executing assembly if it exists.
        /// </summary>
        /// <value>
        /// <see langword="true"/> if a native implementation from the current assembly should be loaded automatically 
        /// at runtime for basic linear algebra and decomposition operations; otherwise, <see langword="false"/>.
        /// The default value is <see langword="false"/>.
        /// </value>
        public static bool AutoLoadCustomProviders {
            get { return autoLoadCustomProviders; }
            set { autoLoadCustomProviders = value; }
        }

        /// <summary>
        /// Gets or sets the path where native binaries should
        /// be located at runtime for automatic loading.
        /// </summary>
        /// <value>
        /// The path where native binaries should
        /// be located at runtime for automatic loading.
        /// </value>
        public static string NativeProviderPath {
            get { return nativeProviderPath; }
            set { nativeProviderPath = value; }
        }

        /// <summary>
        /// Gets or sets the base name for native providers to load automatically.
        /// </summary>
        /// <value>
        /// The base name for native providers to load automatically. The
        /// base name is the filename without all extensions and without a file type
        /// extension. The default value is <c>"Extreme.Numerics.Net35.{0}.Parallel"</c>.
        /// </value>
        public static string NativeProviderBaseName {
            get { return nativeProviderBaseName; }
            set { nativeProviderBaseName = value; }
        }

        /// <summary>
        /// Gets or sets the currently active provider for linear algebra.
        /// </summary>
        public static LinearAlgebraOperations<double, DoubleComplex> LinearAlgebra {
            // Each feature's active implementation is kept by its own ImplementationManager
            // instantiation, so switching one feature leaves the others unchanged.
            get { return ImplementationManager<LinearAlgebraOperations<double, DoubleComplex>>.Current; }
            set { ImplementationManager<LinearAlgebraOperations<double, DoubleComplex>>.Current = value; }
        }

        /// <summary>
        /// Gets or sets the currently active provider for matrix decompositions.
        /// </summary>
        public static DecompositionOperations<double, DoubleComplex> Decompositions {
            get { return ImplementationManager<DecompositionOperations<double, DoubleComplex>>.Current; }
            set { ImplementationManager<DecompositionOperations<double, DoubleComplex>>.Current = value; }
        }

        /// <summary>
        /// Gets or sets the currently active provider for sparse linear algebra.
        /// </summary>
        public static SparseLinearAlgebraOperations<double, DoubleComplex> SparseBlas {
            get { return ImplementationManager<SparseLinearAlgebraOperations<double, DoubleComplex>>.Current; }
            set { ImplementationManager<SparseLinearAlgebraOperations<double, DoubleComplex>>.Current = value; }
        }

        /// <summary>
        /// Gets or sets the currently active provider for performing fast Fourier transforms.
        /// </summary>
        public static FftProvider Fft {
            get { return ImplementationManager<FftProvider>.Current; }
            set { ImplementationManager<FftProvider>.Current = value; }
        }

        /// <summary>
        /// Gets or sets the currently active provider for vector computations.
        /// </summary>
        public static IVectorFunctions<double> ArrayFunctions {
            get { return ImplementationManager<IVectorFunctions<double>>.Current; }
            set { ImplementationManager<IVectorFunctions<double>>.Current = value; }
        }

        /// <summary>
        /// Uses managed code implementations.
        /// </summary>
        public static void UseManaged() {
            // Each feature is switched on its own. Whether one has no managed implementation is
            // decided by ImplementationManager, not here.
            ImplementationManager<LinearAlgebraOperations<double, DoubleComplex>>.UseManaged();
            ImplementationManager<DecompositionOperations<double, DoubleComplex>>.UseManaged();
            ImplementationManager<SparseLinearAlgebraOperations<double, DoubleComplex>>.UseManaged();
            ImplementationManager<FftProvider>.UseManaged();
            ImplementationManager<IVectorFunctions<double>>.UseManaged();
        }

        /// <summary>
        /// Uses the provider specified as argument.
        /// </summary>
        /// <param name="provider">The provider to use.</param>
        public static void UseProvider(CoreProvider provider) {
            // Assignments run one after another, so if a provider getter throws partway, the
            // features set before it keep the new provider while the rest keep the old one. A null
            // provider fails on the first line, before anything is switched.
            LinearAlgebra = provider.LinearAlgebraOperations;
            Decompositions = provider.DecompositionOperations;
            SparseBlas = provider.SparseBlas;
            Fft = provider.Fft;
            ArrayFunctions = provider.ArrayFunctions;
        }

        /// <summary>
        /// Uses the native implementation of every feature if such a native implementation is available.
        /// </summary>
        public static void UseNative() {
            // Each feature falls back on its own. Some may end up native while others stay
            // managed.
            ImplementationManager<LinearAlgebraOperations<double, DoubleComplex>>.UseNative();
            ImplementationManager<DecompositionOperations<double, DoubleComplex>>.UseNative();
            ImplementationManager<SparseLinearAlgebraOperations<double, DoubleComplex>>.UseNative();
            ImplementationManager<FftProvider>.UseNative();
            ImplementationManager<IVectorFunctions<double>>.UseNative();
        }

        /// <summary>
        /// Loads implementation types from the specified assembly.
        /// </summary>
        public static void UseFromAssembly(Assembly assembly) {
            CoreProvider provider = null;
            // Only public exported types are scanned. If several derive from CoreProvider, the
            // last one enumerated wins, and every match is constructed, not just the one kept.
            foreach (System.Type type in assembly.GetExportedTypes()) {
                // The matching type needs a public parameterless constructor and must not be
                // abstract. Otherwise GetConstructor returns null or Invoke throws, and the loop
                // stops with no provider applied.
                if (type.IsSubclassOf(typeof(CoreProvider))) provider = (CoreProvider)type.GetConstructor(System.Type.EmptyTypes).Invoke(null);
            }
            // If no exported type derives from CoreProvider, provider is still null here and
            // UseProvider fails before switching any feature.
            UseProvider(provider);
        }
    }
}
