/*
 * Wraps DrawJig so that subclasses draw short-lived entities only during a WorldDraw pass, while
 * callers keep a separate set of persistent entities that is redrawn on every pass. WorldDraw
 * first disposes the entities drawn on the previous pass and stores the WorldDraw so that Draw can
 * use it. It then calls OnWorldDraw, draws every live persistent entity, drops those found
 * disposed and calls OnEndWorldDraw, clearing the stored WorldDraw at the end. Disposing the jig
 * disposes both sets.
 */
using System;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using Exception = System.Exception;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Colors;

namespace AcMgdLib.EditorInput
{
    /// <summary>
    /// Extends the DrawJig class to make drawing operations safe (they'll
    /// check to make sure they're called from within the WorldDraw 
    /// method).
    /// </summary>
    public abstract class SafeDrawJig : DrawJig, IDisposable, IEnumerable<Drawable>
    {
        protected SafeDrawJig() { }

        /// <summary>
        /// Entities drawn through Draw during the current pass; they are disposed at the start of
        /// the next WorldDraw or by Clear.
        /// </summary>
        private HashSet<Drawable> drawables = new HashSet<Drawable>();

        /// <summary>
        /// Entities added through Add or Replace; they are drawn on every pass until removed or
        /// found disposed.
        /// </summary>
        private HashSet<Drawable> persistent = new HashSet<Drawable>();

        /// <summary>
        /// Non-null only while WorldDraw runs, which is how Draw tells whether it was called from
        /// inside a pass.
        /// </summary>
        private WorldDraw worldDraw;

        /// <summary>
        /// Subclass drawing hook, called once per pass before the persistent set is drawn; its
        /// return value becomes the result of WorldDraw.
        /// </summary>
        protected abstract bool OnWorldDraw(WorldDraw wd);



        protected void Draw(params Entity[] entities)
        {
            // The stored WorldDraw is null outside a pass, so a call from anywhere else throws.
            if (worldDraw == null)
                throw new ArgumentException("Draw() cannot be called directly.");

            if (entities != null && entities.Length > 0)
            {
                var geo = worldDraw.Geometry;

                foreach (var entity in entities)
                {

                    var drawable = entity as Drawable;
                    if (drawable != null)
                    {
                        geo.Draw(drawable);
                        drawables.Add(entity);
                    }
                }
            }
        }

       
        /// <summary>
        /// Returns how many entities were new to the set: after Add(a, b), a later Add(a, c)
        /// returns 1 because a is already present.
        /// </summary>
        public int Add(params Entity[] entities)
        {
            if (entities == null)
                throw new ArgumentNullException("entities");
            int count = persistent.Count;
            persistent.UnionWith(entities);
            return (persistent.Count - count);
        }

        
        public int Remove(params Entity[] entities)
        {
            if (entities == null)
                throw new ArgumentNullException("entities");
            if (entities.Any(e => e == null))
                throw new ArgumentNullException("argument element.");


            int count = persistent.Count;
            persistent.ExceptWith(entities);
             
            // Every passed entity that has AutoDelete set and a null ObjectId is disposed, whether
            // or not it was in the set; the false flag leaves the caller's array uncleared.
            Dispose(entities, false);

            return count - persistent.Count;
        }

        
        /// <summary>
        /// With no entity to replace, or one not in the set, this falls back to Add and returns
        /// whether the replacement was new; replacing an entity with itself changes nothing and
        /// returns false.
        /// </summary>
        public bool Replace(Entity entityToReplace, Entity replacement, bool dispose = true)
        {
            if (replacement == null)
                throw new ArgumentNullException("replacement");

            if (entityToReplace == null || !persistent.Contains(entityToReplace))
                return Add(replacement) > 0;

            if (entityToReplace != replacement)
            {
                persistent.Remove(entityToReplace);
                // Unlike the shared Dispose helper, this checks only AutoDelete and not whether
                // the entity has an ObjectId.
                if (dispose && entityToReplace.AutoDelete)
                    entityToReplace.Dispose();

                return persistent.Add(replacement);
            }

            return false;
        }

        
        public int Count
        {
            get { return persistent.Count; }
        }

        
        /// <summary>
        /// Disposes the short-lived entities and, when asked, the persistent ones, emptying each
        /// set through the shared helper.
        /// </summary>
        protected void Clear(bool includePersistent = false)
        {
            Dispose(drawables);
            if (includePersistent)
                Dispose(persistent);
        }
        protected ICollection<Drawable> Drawables
        {
            get { return persistent; }
        }

        protected sealed override bool WorldDraw(WorldDraw wd)
        {
            // We don't keep references for the dynamic drawables because
            // they can only be updated in the WorldDraw method, but any
            // non-persistent drawables should be disposed by now (in case
            // we've lost the reference in user code).

            Dispose(drawables);

            this.worldDraw = wd;
            bool shouldPrompt = true;
            try
            {
                shouldPrompt = OnWorldDraw(wd);
                var geo = wd.Geometry;

                // Disposed entities are gathered in a separate set because the persistent set
                // cannot be changed while it is being enumerated.
                var invalid = new HashSet<Drawable>();
                foreach (var drawable in persistent)
                    if (!drawable.IsDisposed)
                        geo.Draw(drawable);
                    else
                        invalid.Add(drawable);

                if (invalid.Count > 0) //remove disposed entities.
                    persistent.ExceptWith(invalid);

                this.OnEndWorldDraw(wd);
            }
            catch (Exception)
            {
            }
            finally
            {
                // Reset in finally so that Draw refuses calls again once the pass ends, even after
                // an exception.
                this.worldDraw = null;
            }

            return shouldPrompt;
        }

        protected virtual void OnEndWorldDraw(WorldDraw wd)
        { }

        /// <summary>
        /// Disposes only entities with AutoDelete set and a null ObjectId, so entities already in a
        /// database are left alone; when clear is true, the collection is then emptied unless it is
        /// an array or read-only.
        /// </summary>
        private static void Dispose<T>(IEnumerable<T> items, bool clear = true)
            where T : Drawable
        {
            if (items != null)
            {
                foreach (var entity in items.OfType<Drawable>())
                {
                    if (entity.AutoDelete && entity.Id.IsNull)
                        entity.Dispose();
                }

                //try to clear...
                if (clear)
                {
                    var target = items as ICollection<T>;
                    if (target != null && !(items is T[]) && !target.IsReadOnly)
                        target.Clear();
                }
            }
        }

        public void Dispose()
        {
            // Dispose sets the short-lived set to null, so a second call does nothing.
            if (drawables != null)
            {
                Clear(true);
                drawables = null;
            }
        }

        public IEnumerator<Drawable> GetEnumerator()
        {
            if (persistent != null)
                return persistent.GetEnumerator();

            return Enumerable.Empty<Drawable>().GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }
}
