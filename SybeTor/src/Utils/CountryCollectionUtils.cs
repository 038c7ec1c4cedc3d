using System.Collections.Generic;

namespace SybeTor.Utils
{
    /// <summary>
    /// Maps each country key of the server list to the nation names (as the servers' COUNTRY
    /// text gives them) filed under it; the nations are those WorldMap draws.
    /// </summary>
    public class CountryCollectionUtils<TKey, TValue> : Dictionary<TKey, TValue>
    {
        public CountryCollectionUtils()
        {
            Add((TKey)(object)"Europe", (TValue)(object)new List<string> { "United Kingdom", "Ukraine", "Switzerland", "Sweden", "Spain", "Slovenia", "Serbia", "Russia", "Romania", "Poland", "Norway", "Netherlands", "Moldova", "Luxembourg", "Lithuania", "Latvia", "Italy", "Isle of Man", "Ireland", "Iceland", "Hungary", "Germany", "France", "Finland", "Estonia", "Denmark", "Czech", "Bulgaria", "Belgium", "Austria" });
            Add((TKey)(object)"America", (TValue)(object)new List<string> { "United States", "Panama", "Mexico", "Colombia", "Chile", "Canada", "Brazil" });
            Add((TKey)(object)"Asia", (TValue)(object)new List<string> { "Vietnam", "Turkey", "Korea, South", "Singapore", "Philippines", "Pakistan", "Malaysia", "Japan", "Indonesia", "India", "Hong Kong" });
            Add((TKey)(object)"Africa", (TValue)(object)new List<string> { "South Africa", "Nigeria", "Egypt" });
            Add((TKey)(object)"Oceania", (TValue)(object)new List<string> { "New Zealand", "Australia" });
        }
    }
}
