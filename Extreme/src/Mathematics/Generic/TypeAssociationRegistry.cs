using System;
using System.Collections.Generic;

namespace Extreme.Mathematics.Generic
{
    /// <summary>
    /// Finds the object that implements a role (such as "Arithmetic") for a type.
    /// </summary>
    public static class TypeAssociationRegistry
    {
        private static readonly Dictionary<Type, Type> arithmetic = new Dictionary<Type, Type>
        {
            { typeof(double), typeof(DoubleOperations) },
            { typeof(Complex<double>), typeof(ComplexDoubleOperations) },
            { typeof(Complex<>), typeof(ComplexOperations<>) },
        };
        private static readonly Dictionary<Type, object> instances = new Dictionary<Type, object>();

        /// <summary>
        /// Returns the instance associated with <paramref name="type"/> under <paramref name="key"/>.
        /// </summary>
        public static object GetInstance(Type type, string key)
        {
            if (type == null) throw new ArgumentNullException("type");
            if (key != "Arithmetic") throw new ArgumentOutOfRangeException("key");
            lock (instances)
            {
                object instance;
                if (instances.TryGetValue(type, out instance)) return instance;
                Type implementation;
                if (!arithmetic.TryGetValue(type, out implementation))
                {
                    if (type.IsGenericType && arithmetic.TryGetValue(type.GetGenericTypeDefinition(), out implementation))
                        implementation = implementation.MakeGenericType(type.GetGenericArguments());
                    else
                        // A type of this library has its operations in a type named after it (BigFloat: BigFloatOperations).
                        implementation = typeof(TypeAssociationRegistry).Assembly.GetType(type.FullName + "Operations");
                }
                if (implementation == null) throw new NotSupportedException();
                instance = Activator.CreateInstance(implementation);
                instances.Add(type, instance);
                return instance;
            }
        }
    }
}
