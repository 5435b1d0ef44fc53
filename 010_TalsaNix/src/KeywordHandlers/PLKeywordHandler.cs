/*
 * Maps keyword strings to polyline transforms. Subclasses register them in their constructors
 * through AddHandler, and Handle runs the matching transform and returns whether the jig should
 * stop.
 */
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;

namespace TalsaNix.KeywordHandlers
{
    public class PLKeywordHandler
    {
        private Dictionary<string, ITransformPL> Handlers = new Dictionary<string, ITransformPL>();

        public bool Handle(Polyline pl, string keyword)
        {
            // Lookup uses the dictionary's default, case-sensitive comparer, so a keyword with no
            // registered handler throws.
            if (!Handlers.ContainsKey(keyword))
            {
                throw new Exception("keyword not found!");
            }

             return Handlers[keyword].Handle(pl);
        }

        protected void AddHandler(string keyword, ITransformPL handler)
        {
            // Registering a keyword again replaces the handler stored earlier.
            if (Handlers.ContainsKey(keyword))
            {
                Handlers[keyword] = handler;
                return;
            }

            Handlers.Add(keyword, handler);

        }
    }
}
