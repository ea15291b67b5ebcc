/*
 * Fills the static non-public fields of a type with delegates that create objects through a single
 * constructor, finding both by metadata token in the first module of the executing assembly. For
 * each field a dynamic method is emitted that takes the constructor's parameters, loads them all,
 * creates the object with newobj and returns it. Resolution errors are rethrown, while a failure
 * for a single field is ignored and that field stays unset.
 */
using A;
using System;
using System.Reflection;
using System.Reflection.Emit;

namespace A
{
	internal class VO
	{
		private static readonly int reserved1;
		private static readonly int reserved2;
		private static readonly ModuleHandle module;

		static VO() {
			if (typeof (MulticastDelegate) != null) {
				module = Assembly.GetExecutingAssembly().GetModules()[0].ModuleHandle;
			}
		}

		public static void A(int typeToken, int constructorToken, int declaringTypeToken)
		{
			Type type;
			ConstructorInfo constructorInfo;
			try
			{
				type = Type.GetTypeFromHandle(module.ResolveTypeHandle(typeToken));
				// Same sentinel as in UO: the constructor is resolved on its own, or otherwise in
				// the context of the given declaring type.
				if (declaringTypeToken == 0xffffff)
				{
					constructorInfo = (ConstructorInfo) MethodInfo.GetMethodFromHandle(module.ResolveMethodHandle(constructorToken));
				}
				else
				{
					constructorInfo = (ConstructorInfo) MethodInfo.GetMethodFromHandle(module.ResolveMethodHandle(constructorToken), module.ResolveTypeHandle(declaringTypeToken));
				}
			}
			catch (Exception)
			{
				throw;
			}
			foreach (FieldInfo field in type.GetFields(BindingFlags.NonPublic | BindingFlags.Static | BindingFlags.GetField))
			{
				try
				{
					ParameterInfo[] parameters = constructorInfo.GetParameters();
					int num = parameters.Length;
					Type[] parameterTypes = new Type[num];
					for (int i = 0; i < num; i++)
					{
						parameterTypes[i] = parameters[i].ParameterType;
					}
					DynamicMethod method = new DynamicMethod(string.Empty, constructorInfo.DeclaringType, parameterTypes, type, true);
					ILGenerator iLGenerator = method.GetILGenerator();
					// A constructor without parameters loads nothing, and the method returns the
					// new object at once.
					if (num > 0)
					{
						iLGenerator.Emit(OpCodes.Ldarg_0);
					}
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
					iLGenerator.Emit(OpCodes.Newobj, constructorInfo);
					iLGenerator.Emit(OpCodes.Ret);
					field.SetValue(null, method.CreateDelegate(field.FieldType));
				}
				catch (Exception)
				{
				}
			}
		}
	}
}
