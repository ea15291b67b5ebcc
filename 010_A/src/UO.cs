/*
 * Fills the static non-public fields of a type with delegates to a single method, finding both the
 * type and the method by metadata token in the first module of the executing assembly. A static
 * method is bound directly. For an instance method, a dynamic method is emitted whose first
 * parameter is the target, by reference for a value type and as object otherwise, followed by the
 * method's own parameters; it loads every argument and calls the method. A token that does not
 * resolve throws, while a field whose delegate cannot be made is left unset.
 */
namespace A
{
	using System;
	using System.Reflection;
	using System.Reflection.Emit;

	internal class UO
	{
		private static readonly int reserved1;
		private static readonly int reserved2;
		private static readonly int reserved3;
		private static readonly ModuleHandle module;

		static UO()
		{
			if (typeof (MulticastDelegate) != null)
			{
				module = Assembly.GetExecutingAssembly().GetModules()[0].ModuleHandle;
			}
		}

		public UO()
		{
		}

		private int Marker
		{
			get { return 1; }
		}

		public static void A(int typeToken, int methodToken, int declaringTypeToken)
		{
			Type type;
			MethodInfo method;
			try
			{
				type = Type.GetTypeFromHandle(module.ResolveTypeHandle(typeToken));
				// This value means the method is resolved on its own; any other token is passed as
				// the declaring type, and the method is resolved in that type's context.
				if (declaringTypeToken == 0xffffff)
				{
					method = (MethodInfo) MethodInfo.GetMethodFromHandle(module.ResolveMethodHandle(methodToken));
				}
				else
				{
					method = (MethodInfo) MethodInfo.GetMethodFromHandle(module.ResolveMethodHandle(methodToken), module.ResolveTypeHandle(declaringTypeToken));
				}
			}
			catch (Exception)
			{
				throw;
			}
			foreach (FieldInfo info in type.GetFields(BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.GetField))
			{
				try
				{
					Delegate proxy;
					if (method.IsStatic)
					{
						proxy = Delegate.CreateDelegate(info.FieldType, method);
					}
					else
					{
						ParameterInfo[] parameters = method.GetParameters();
						int num = parameters.Length + 1;
						Type[] parameterTypes = new Type[num];
						if (method.DeclaringType.IsValueType)
						{
							parameterTypes[0] = method.DeclaringType.MakeByRefType();
						}
						else
						{
							parameterTypes[0] = typeof (Object);
						}
						for (int i = 1; i < num; i++)
						{
							parameterTypes[i] = parameters[i - 1].ParameterType;
						}
						DynamicMethod dynamicMethod = new DynamicMethod(string.Empty, method.ReturnType, parameterTypes, type, true);
						ILGenerator iLGenerator = dynamicMethod.GetILGenerator();
						iLGenerator.Emit(OpCodes.Ldarg_0);
						// With two method parameters num is 3, and arguments 0, 1 and 2 are loaded
						// by the short forms; from index 4 on, Ldarg_S takes the index as a byte.
						if (num > 1)
						{
							iLGenerator.Emit(OpCodes.Ldarg_1);
						}
						if (num > 2)
						{
							iLGenerator.Emit(OpCodes.Ldarg_2);
						}
						if (num > 3)
						{
							iLGenerator.Emit(OpCodes.Ldarg_3);
						}
						if (num > 4)
						{
							for (int j = 4; j < num; j++)
							{
								iLGenerator.Emit(OpCodes.Ldarg_S, (byte) j);
							}
						}
						// A field marked FamilyOrAssembly gets a virtual call; other fields call
						// the given method directly.
						iLGenerator.Emit(info.IsFamilyOrAssembly ? OpCodes.Callvirt : OpCodes.Call, method);
						iLGenerator.Emit(OpCodes.Ret);
						proxy = dynamicMethod.CreateDelegate(info.FieldType);
					}
					info.SetValue(null, proxy);
				}
				catch (Exception)
				{
				}
			}
		}
	}
}
