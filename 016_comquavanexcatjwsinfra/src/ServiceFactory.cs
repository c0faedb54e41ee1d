namespace com.quavanex.catjwsinfra {
    using System;

    using com.quavanex.catjwsinfra.catjwsipool;

    /// <summary>
    /// Concrete implementation of the PooledObjectFactory interface for managing
    /// the lifecycle of pooled objects.
    /// </summary>
    public class ServiceFactory : PooledObjectFactory {
        private ServiceDescriptor _descriptor;

        /// <summary>
        /// Constructor of ServiceFactory.
        /// </summary>
        /// <param name="descriptor">Service descriptor containing information
        /// on objects that will be managed by this object pool.</param>
        public ServiceFactory(ServiceDescriptor descriptor) {
            // Every object this factory creates shares this one descriptor.
            _descriptor = descriptor;
        }

        /// <summary>
        /// Creates an object.
        /// </summary>
        /// <returns>The object.</returns>
        /// <exception cref="ConfigurationException">
        /// Thrown on a configuration error.
        /// </exception>
        public virtual Object createObject() {
            Object obj = null;

            // Each call builds a fresh local proxy, and configuration errors from createProxy
            // reach the pool unchanged.
            obj = GenericLocalProxy.createProxy(_descriptor);

            return obj;
        }
    }
}
