/*
 * Works like VO, but each delegate runs a constructor on existing storage instead of making a new
 * object. The emitted method takes the declaring type by reference, followed by the constructor's
 * parameters. It calls the constructor with call rather than newobj and returns nothing, so the
 * value is initialized in place. Tokens resolve in the first module of the executing assembly;
 * resolution errors are rethrown, and a field whose delegate cannot be made is skipped.
 */
using A;
using System;
using System.Reflection;
using System.Reflection.Emit;

namespace A
{
	internal class WO
	{
		private static readonly int reserved1;
		private static readonly int reserved2;
		private static readonly ModuleHandle module;

		static WO()
		{
			if (typeof (MulticastDelegate) != null)
			{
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
					// The extra slot holds the reference to the value, so num is at least 1 and
					// argument 0 is always loaded.
					int num = parameters.Length + 1;
					Type[] parameterTypes = new Type[num];
					parameterTypes[0] = constructorInfo.DeclaringType.MakeByRefType();
					for (int i = 1; i < num; i++)
					{
						parameterTypes[i] = parameters[i - 1].ParameterType;
					}
					DynamicMethod method = new DynamicMethod(string.Empty, null, parameterTypes, type, true);
					ILGenerator iLGenerator = method.GetILGenerator();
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
							iLGenerator.Emit(OpCodes.Ldarg_S, (byte)j);
						}
					}
					// Call on a constructor allocates nothing, so the value referenced by the
					// first argument is initialized in place.
					iLGenerator.Emit(OpCodes.Call, constructorInfo);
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
