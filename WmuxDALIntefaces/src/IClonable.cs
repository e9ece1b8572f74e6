using LogoFX.Data;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// The clonable interface.
    /// </summary>
    /// <typeparam name="T"> The class which has to be cloned. </typeparam>
    public interface IClonable<T> where T : IModel
    {
        /// <summary>
        /// Makes clone of some exsisting object, by using a copy constructor
        /// or cloning method.
        /// </summary>
        /// <returns>The clone ov the object.</returns>
        T Clone();
    }
}
