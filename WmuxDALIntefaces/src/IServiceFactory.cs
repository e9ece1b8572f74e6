namespace WmuxDALIntefaces
{
    /// <summary>
    /// Marks a factory that IServiceLocator hands out.
    /// </summary>
    public interface IServiceFactory
    {
    }

    /// <summary>
    /// A service that ISingletoneServiceFactory keeps one instance of; it is disposed when removed.
    /// </summary>
    public interface ISingletoneService : System.IDisposable
    {
    }

    /// <summary>
    /// Factories are looked up by their interface type and must be classes.
    /// </summary>
    public interface IServiceLocator
    {
        T ServiceFactory<T>() where T : class, IServiceFactory;
    }

    public interface ISingletoneServiceFactory : IServiceFactory
    {
        /// <summary>
        /// Instances live inside the factory until they are removed one at a time or all together.
        /// </summary>
        T Service<T>() where T : class, ISingletoneService;
        void RemoveAllServices();
        void RemoveService<T>() where T : ISingletoneService;

    }
}
