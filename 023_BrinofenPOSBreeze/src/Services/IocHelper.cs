/*
 * Resolves IBreezeFactory from IocContainer on every access, relying on
 * BreezeFactory.RegisterRepositories having registered it.
 */
using Brinofen.Common;
using Brinofen.POS.Breeze.Interfaces;

namespace Brinofen.POS.Breeze.Services
{
	static class IocHelper
	{
		internal static IBreezeFactory BreezeFactory
		{
			get
			{
				return IocContainer.Resolve<IBreezeFactory>();
			}
		}
	}
}
