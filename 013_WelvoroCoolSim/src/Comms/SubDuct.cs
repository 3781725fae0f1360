/*
 * Builds a sub duct, a box shaped duct with diffuser planes on it, from a legacy record, and draws
 * it. RefreshFromLegacy sets the name, colour, size and position, and adds a Diffuser for each
 * legacy diffuser entry. updateEngine later turns that state into a fresh BoxObject with one
 * filled plane per diffuser. The GraphicsObject property hands back that box. It stays null until
 * updateEngine has built it once.
 */
using System;
using System.Linq;
using Welvoro.Comm.Base;
using Welvoro.Graphics.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Atoms;
using AtomLists = Welvoro.Comm.AtomLists;

namespace Welvoro.CoolSim.Comms
{
	public class SubDuct : Duct
	{
		protected bool m_mayHaveDiffusers;
		protected bool m_mayHaveSubDucts;
		protected bool m_mayHaveInlineCracs;

		[System.ComponentModel.Browsable(false)]
		public override Welvoro.Graphics.Base.GraphicsObject GraphicsObject
		{
			get
			{
				// The box is rebuilt each time updateEngine runs, so the value returned here can
				// change from one call to the next.
				return bo;
			}
		}

		Welvoro.Graphics.Base.BoxObject bo;

		public SubDuct()
		{
			this.SmallIconResource = "ductbtn.png";
			// This container is the one the Diffuser objects built in RefreshFromLegacy are added
			// to.
			this.Add("Diffusers", new Welvoro.Comm.Graphics.Geometry.SimpleGeometryContainer());
		}

		[Welvoro.Comm.Base.LaunchableMethodAttribute("Geometry")]
		public override void RefreshFromLegacy(Welvoro.Comm.Context.ICommContext context)
		{
			this.IsGeometryActive = true;
			this.IsGeometryVisible = true;

			// Records that hold a "Main Duct Name" entry are not imported here, and neither is a
			// null Legacy. In both cases only the base refresh at the end runs.
			if (Legacy != null && !Legacy.Contains("Main Duct Name"))
			{
				string name = ((StringComm)Legacy["Sub Duct Name"]).Value;
				// An empty legacy name gets the parent's next free common name. A name already
				// used in the parent gets the next free variant of that name, so siblings never
				// share a name.
				this.Name = (string.IsNullOrEmpty(name)) ? this.Parent.GetNextAvailableName(this.getCommonName()) :
					((this.Parent.Contains(name)) ? this.Parent.GetNextAvailableName(name) : name);
				
				this.Color.R.Value = Singletons.CoolSimColors.Instance["Duct"].R.Value;
				this.Color.G.Value = Singletons.CoolSimColors.Instance["Duct"].G.Value;
				this.Color.B.Value = Singletons.CoolSimColors.Instance["Duct"].B.Value;
				this.Color.A.Value = Singletons.CoolSimColors.Instance["Duct"].A.Value;

				AtomLists.TripletComm dir = new AtomLists.TripletComm();
				this.stringToUnitVector(((StringComm)Legacy["Sub Duct Direction"]).Value, ref dir);
				// Length lies along the run direction and width across it. If the direction is
				// neither ±X nor ±Z, neither size is set, and the direction check below then
				// throws.
				if (Math.Abs(dir.X.Value) == 1.0)
				{
					this.Size.X.Value = ((DoubleComm)Legacy["Sub Duct Length"]).Value;
					this.Size.Z.Value = ((DoubleComm)Legacy["Sub Duct Width"]).Value;
				}
				else if (Math.Abs(dir.Z.Value) == 1.0)
				{
					this.Size.X.Value = ((DoubleComm)Legacy["Sub Duct Width"]).Value;
					this.Size.Z.Value = ((DoubleComm)Legacy["Sub Duct Length"]).Value;
				}
				this.Size.Y.Value = ((DoubleComm)Legacy["Sub Duct Height"]).Value;

				// Translation is the box centre, so half the height is added to the legacy bottom
				// edge. For example, start 2 and height 1 give a centre Y of 2.5.
				this.Transform.Translation.Y.Value =
					((DoubleComm)Legacy["Sub Duct Start Y"]).Value + 0.5 * this.Size.Y.Value;

				double subPos = ((DoubleComm)Legacy["Sub Duct Start X (or Z)"]).Value;
				double x_mult = 1.0;
				double z_mult = 0.0;
				IContainerComm dt = this.GetNextCommParentByType("Duct");
				// The start offset is applied along X unless the enclosing Duct's main direction
				// is "Z".
				if (dt != null && dt.Contains("Main Duct Direction") && ((StringComm)dt["Main Duct Direction"]).Value == "Z")
				{
					z_mult = 1.0;
					x_mult = 0.0;
				}

				// The half size terms cancel out, so only subPos is added, and only on the axis
				// chosen above.
				this.Transform.Translation.X.Value =
					this.Transform.Translation.X.Value -
					0.5 * this.Size.X.Value +
					0.5 * this.Size.X.Value +
					subPos * x_mult;
				this.Transform.Translation.Z.Value =
					this.Transform.Translation.Z.Value -
					0.5 * this.Size.Z.Value +
					0.5 * this.Size.Z.Value +
					subPos * z_mult;
				// The centre is then moved one full length along the run direction. For example,
				// direction +X with length 4 moves X by +4.
				if (dir.X.Value == 1.0)
				{
					this.Transform.Translation.X.Value += this.Size.X.Value;
				}
				else if (dir.X.Value == -1.0)
				{
					this.Transform.Translation.X.Value -= this.Size.X.Value;
				}
				else if (dir.Z.Value == 1.0)
				{
					this.Transform.Translation.Z.Value += this.Size.Z.Value;
				}
				else if (dir.Z.Value == -1.0)
				{
					this.Transform.Translation.Z.Value -= this.Size.Z.Value;
				}
				else
				{
					throw new NotSupportedException();
				}

				int numDiffusers = ((IntegerComm)Legacy["Number of Diffusers on Sub Duct"]).Value;
				if (numDiffusers > 0)
				{
					for (int i = 0; i < numDiffusers; i++)
					{
						// Diffuser entries are keyed as the base key, then the base key plus " 1",
						// " 2" and so on. With 3 diffusers, the keys read are the base key, "… 1"
						// and "… 2". Entries that are missing are skipped.
						string key = "Sub Duct Diffuser Object Module";
						if (i > 0)
						{
							key += " ";
							key += i.ToString();
						}
						IContainerComm diffLeg = (IContainerComm)Legacy[key];
						if (diffLeg != null)
						{
							Diffuser diffuser = new Diffuser();
							diffuser.Name = ((StringComm)diffLeg["Diffuser Name"]).Value;
							diffuser.Size.X.Value = ((DoubleComm)diffLeg["Diffuser Length"]).Value;
							diffuser.Size.Z.Value = ((DoubleComm)diffLeg["Diffuser Width"]).Value;

							double diffPos = ((DoubleComm)diffLeg["Diffuser Start Position"]).Value;
							// Diffuser offsets are measured from the sub duct's centre. A positive
							// direction starts from the near end: length 4, diffuser 1 and
							// position 1 give -2 + 0.5 + 1 = -0.5.
							if (dir.X.Value == 1.0)
							{
								diffuser.Transform.Translation.X.Value =
									-0.5 * this.Size.X.Value +
									0.5 * diffuser.Size.X.Value +
									diffPos * dir.X.Value;
								diffuser.Transform.Translation.Z.Value = 0.0;
							}
							else if (dir.Z.Value == 1.0)
							{
								diffuser.Transform.Translation.X.Value = 0.0;
								diffuser.Transform.Translation.Z.Value =
									-0.5 * this.Size.Z.Value +
									0.5 * diffuser.Size.Z.Value +
									diffPos * dir.Z.Value;
							}
							else if (dir.X.Value == -1.0)
							{
								// A negative direction starts from the far end and counts
								// backwards. The same numbers give 2 - 0.5 - 1 = 0.5.
								diffuser.Transform.Translation.X.Value =
									0.5 * this.Size.X.Value -
									0.5 * diffuser.Size.X.Value +
									diffPos * dir.X.Value;
								diffuser.Transform.Translation.Z.Value = 0.0;
							}
							else if (dir.Z.Value == -1.0)
							{
								diffuser.Transform.Translation.X.Value = 0.0;
								diffuser.Transform.Translation.Z.Value =
									0.5 * this.Size.Z.Value -
									0.5 * diffuser.Size.Z.Value +
									diffPos * dir.Z.Value;
							}
							else
							{
								throw new NotSupportedException();
							}
							// The legacy height is moved into the duct's frame by subtracting half
							// the duct height.
							diffuser.Transform.Translation.Y.Value = ((DoubleComm)diffLeg["Diffuser Height"]).Value - 0.5 * this.Size.Y.Value;

							this.Diffusers.Add(diffuser);
						}
					}
				}
			}

			// The base refresh runs last on every path, after this type's own fields are filled
			// in.
			base.RefreshFromLegacy(context);
		}

		protected override void updateEngine(Welvoro.Graphics.Interfaces.IGraphicsEngine engine, Welvoro.Comm.Context.ICommContext context)
		{
			// No box is built while geometry is inactive or the duct is being edited. In that case
			// bo keeps the box from the previous run.
			if (!this.IsGeometryActive || this.IsEditing) return;

			bo = new Welvoro.Graphics.Base.BoxObject();
			bo.Name = this.Name;
			bo.Size.Set(this.Size.X.Value, this.Size.Y.Value, this.Size.Z.Value);
			bo.Translation.Set(this.Transform.Translation.X.Value,
				this.Transform.Translation.Y.Value,
				this.Transform.Translation.Z.Value);
			bo.Color.Set(this.Color.R.Value, this.Color.G.Value, this.Color.B.Value, this.Color.A.Value);
			// Text is placed on the left and right faces only, and the box is drawn with an
			// outline in the "Duct Outline" colour.
			bo.TextFaces = Welvoro.Graphics.Base.AlignFaces.Right | Welvoro.Graphics.Base.AlignFaces.Left;
			bo.Scribe = true;
			bo.ScribeColor.Set(Singletons.CoolSimColors.Instance["Duct Outline"].R.Value,
				Singletons.CoolSimColors.Instance["Duct Outline"].G.Value,
				Singletons.CoolSimColors.Instance["Duct Outline"].B.Value,
				Singletons.CoolSimColors.Instance["Duct Outline"].A.Value);

			foreach (Diffuser diff in Diffusers)
			{
				diff.DebugOut("UpdateEngine foreach diffuser: Name=" + diff.Name);
				Welvoro.Graphics.Base.PlaneObject diffuserObject = new Welvoro.Graphics.Base.PlaneObject();
				diffuserObject.Color.Set(Singletons.CoolSimColors.Instance["Diffuser"].R.Value,
					Singletons.CoolSimColors.Instance["Diffuser"].G.Value,
					Singletons.CoolSimColors.Instance["Diffuser"].B.Value,
					Singletons.CoolSimColors.Instance["Diffuser"].A.Value);
				diffuserObject.SizeX = Convert.ToSingle(diff.Size.X.Value);
				diffuserObject.SizeZ = Convert.ToSingle(diff.Size.Z.Value);
				diffuserObject.Filled = true;
				diffuserObject.Scribe = true;
				diffuserObject.ScribeColor.Set(Singletons.CoolSimColors.Instance["Diffuser Outline"].R.Value,
					Singletons.CoolSimColors.Instance["Diffuser Outline"].G.Value,
					Singletons.CoolSimColors.Instance["Diffuser Outline"].B.Value,
					Singletons.CoolSimColors.Instance["Diffuser Outline"].A.Value);
				diffuserObject.Translation.Set(diff.Transform.Translation.X.Value, diff.Transform.Translation.Y.Value, diff.Transform.Translation.Z.Value);
				// Each diffuser becomes a filled, outlined plane that is a child of the box. Its
				// translation comes from the Diffuser's own transform.
				bo.AddChild(diffuserObject);
			}

			// The box, with all its diffuser children, is handed to CreateObject only after every
			// child has been added.
			this.CreateObject(bo);
		}
	}
}
