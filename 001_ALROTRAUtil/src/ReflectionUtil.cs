using System.ComponentModel;

namespace ALROTRA.Util
{
	public class ReflectionUtil
	{
		/// <summary>
		/// The descriptor of the named property of the object, or null when it has none.
		/// </summary>
		public static PropertyDescriptor GetPropertyDescriptor(object component, string propertyName)
		{
			return TypeDescriptor.GetProperties(component).Find(propertyName, false);
		}
	}
}
