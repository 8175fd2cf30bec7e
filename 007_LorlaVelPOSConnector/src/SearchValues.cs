/*
 * Two enums: which part of the input a search reads, and how it compares it.
 */
using LorlaVel.VSFramework;
using LorlaVel.VSFramework.OrderProcessing;
using Microsoft.Web.Services3.Policy;

namespace LorlaVel.POSConnector
{
	public enum SearchInputValue
	{
		None = 0,
		AnyWord,
		FirstWord,
		SecondWord,
		ThirdWord,
		CompleteLine
	}

	public enum SearchOpValue
	{
		None = 0,
		StartsWith,
		EndsWith,
		ExactMatch,
		Contains
	}
}
