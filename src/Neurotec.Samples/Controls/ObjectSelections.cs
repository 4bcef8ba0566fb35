/*
 * Holds the outlines for one image plus the active one, and keeps them in step with a SentiSight
 * model. Commit takes the model out of recognition, removes the entries of edited outlines and
 * adds all pending outlines in one batch. It then regeneralizes and re-registers the model and
 * stores the new ids. DeleteActiveSelection removes one outline from the list and, when it is
 * committed, from the model too.
 */
using System;
using System.Collections.Generic;
using Neurotec.SentiSight;
using Neurotec.Images;

namespace Neurotec.Samples.Controls
{
	public class ObjectSelections : List<ObjectSelection>
	{
		ObjectSelection _active;
		bool _markedAsInvalid;
		public ObjectSelections()
		{
			_active = null;
			_markedAsInvalid = false;
		}

		public ObjectSelection Active
		{
			get
			{
				return _active;
			}
			set
			{
				_active = value;
			}
		}

		/// <summary>
		/// The flag is only stored and returned, and nothing in this class acts on it.
		/// </summary>
		public bool IsInvalid
		{
			get
			{
				return _markedAsInvalid;
			}
			set
			{
				_markedAsInvalid = value;
			}
		}

		public void Commit(SEEngine engine, SEModel model, NImage image, out string quality)
		{
			quality = null;

			// Recognition uses the engine object as the model's key here, matching the AddModel
			// call below.
			if (engine.Recognition.GetModelIds().Length > 0)
			{
				engine.Recognition.RemoveModel(engine);
			}

			uint id;
			foreach (var objSel in this)
			{
				if (objSel.CheckRemoveFromModel(out id))
				{
					engine.Learning.RemoveFromModel(model, id);
				}
			}

			SEShape shape;
			NImage mask;
			var shapes = new List<SEShape>();
			var masks = new List<NImage>();
			var objSelections = new List<ObjectSelection>();
			foreach (var objSel in this)
			{
				if (objSel.CheckAddToModel(out shape, out mask))
				{
					shapes.Add(shape);
					masks.Add(mask);
					objSelections.Add(objSel);
				}
			}

			SEStatus[] statuses = null;
			uint[] ids = null;
			if (shapes.Count > 0)
			{
				statuses = engine.Learning.AddToModel(model, image, masks.ToArray(), shapes.ToArray(), out ids);
				quality = string.Empty;
				// Builds one entry per shape, joined by ", ". For two shapes where the first
				// succeeds and the second fails, the text is the first shape's quality followed by
				// the second's status name.
				for (int i = 0; i < statuses.Length; i++)
				{
					if (statuses[i] == SEStatus.Ok)
					{
						quality += model.GetQuality(ids[i]).ToString();
					}
					else
					{
						quality += statuses[i].ToString();
					}
					if (i != statuses.Length - 1) quality += ", ";
				}
			}

			SEStatus status;
			// An empty model is neither generalized nor registered.
			if (!model.IsEmpty)
			{
				if (!model.IsGeneralized)
				{
					status = engine.Learning.GeneralizeModel(model);
					if (status != SEStatus.Ok)
					{
						throw new Exception(string.Format("Generalization failed. Status: {0}", status));
					}
				}
				
				status = engine.Recognition.AddModel(model, engine);
				if (status != SEStatus.Ok)
				{
					throw new Exception(string.Format("Failed to add model to recognition. Status: {0}", status));
				}
			}

			var objSelToRemove = new List<ObjectSelection>(); 
			if (statuses != null)
			{
				// Statuses are read by the same index as the selections gathered above, so each id
				// goes to the matching outline. Outlines whose add failed are dropped from the
				// list.
				for (int i = 0; i < statuses.Length; i++)
				{
					if (statuses[i] == SEStatus.Ok) objSelections[i].Id = ids[i];
					else objSelToRemove.Add(objSelections[i]);
				}
			}
			foreach (var objSel in objSelToRemove)
			{   
				this.Remove(objSel);
			}
		}

		public void ActivateFirstSelection()
		{
			if (this.Count > 0) this._active = this[0];
			else this._active = null;
		}

		/// <summary>
		/// Only a committed outline touches the engine: recognition is re-registered under modelId
		/// after the removal if regions remain. Afterwards the first remaining outline becomes active.
		/// </summary>
		public void DeleteActiveSelection(SEEngine engine, SEModel model, object modelId)
        {
            if (_active != null)
            {
                if (_active.IsCommited)
                {
                    engine.Recognition.RemoveModel(modelId);
                    engine.Learning.RemoveFromModel(model, _active.Id);
                    // Without regions left the model is neither generalized nor registered.
                    if (model.IsEmpty)
                    {
                        Remove(_active);
                        ActivateFirstSelection();
                        return;
                    }
                    SEStatus status;
                    if (!model.IsGeneralized)
                    {
                        status = engine.Learning.GeneralizeModel(model);
                        if (status != SEStatus.Ok)
                        {
                            throw new Exception(string.Format("Failed to generalize model. Reason: {0}", status));
                        }
                    }
                    status = engine.Recognition.AddModel(model, modelId);
                    if (status != SEStatus.Ok)
                    {
                        throw new Exception(string.Format("Failed to add model to recognition. Reason: {0}", status));
                    }
                }

                Remove(_active);
            }
            ActivateFirstSelection();
        }
	}
}
