/*
 * A debug window that hosts one DebugViewControl filling its client area and forwards each public
 * call (application link, events, debug text, clearing) straight to that control. It also builds
 * an EventData table, with an auto-incrementing integer id and three more columns, chained through
 * two binding sources, but the form's own methods never touch that table.
 */
using System;
using System.ComponentModel;
using System.Data;
using Welvoro.Comm;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Gui.Forms
{
	public class DebugView : System.Windows.Forms.Form
	{
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Holds the EventData table, which eventDataBindingSource reaches through m_bindingSource
        /// by naming it as DataMember.
        /// </summary>
        private System.Data.DataSet m_eventData;
        private System.Data.DataTable m_eventTable;
        private System.Data.DataColumn dataColumn1;
        private System.Data.DataColumn dataColumn2;
        private System.Data.DataColumn dataColumn3;
        private System.Data.DataColumn dataColumn4;
        private System.Windows.Forms.BindingSource m_bindingSource;
        private System.Windows.Forms.BindingSource eventDataBindingSource;
        private Welvoro.Comm.Gui.UserControls.DebugViewControl m_debugViewControl1;
		public DebugView()
		{
			InitializeComponent();
		}
		
		public void SetDebugInfo(string text)
		{
            m_debugViewControl1.SetDebugInfo(text);
		}
		public void SetApp(IApplicationComm app)
		{
			m_debugViewControl1.AppComm = app;
		}
		/// <summary>
		/// The form keeps no copy of the event; it goes only to the control.
		/// </summary>
		public void AddEvent(string eventId,DateTime time,string data)
		{
            m_debugViewControl1.AddEvent(eventId, time, data);
		}
		public void Clear()
		{
			m_debugViewControl1.Clear();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Only the managed pass disposes the container, which owns both binding sources
			// created in InitializeComponent.
			if (disposing)
			{
				if(components!=null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DebugView));
            this.eventDataBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.m_bindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.m_eventData = new System.Data.DataSet();
            this.m_eventTable = new System.Data.DataTable();
            this.dataColumn1 = new System.Data.DataColumn();
            this.dataColumn2 = new System.Data.DataColumn();
            this.dataColumn3 = new System.Data.DataColumn();
            this.dataColumn4 = new System.Data.DataColumn();
            this.m_debugViewControl1 = new Welvoro.Comm.Gui.UserControls.DebugViewControl();
            ((System.ComponentModel.ISupportInitialize)(this.eventDataBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_bindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_eventData)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_eventTable)).BeginInit();
            this.SuspendLayout();
            // 
            // eventDataBindingSource
            // 
            this.eventDataBindingSource.DataMember = "EventData";
            this.eventDataBindingSource.DataSource = this.m_bindingSource;
            // 
            // m_bindingSource
            // 
            this.m_bindingSource.DataSource = this.m_eventData;
            this.m_bindingSource.Position = 0;
            // 
            // m_eventData
            // 
            this.m_eventData.DataSetName = "NewDataSet";
            this.m_eventData.Tables.AddRange(new System.Data.DataTable[] {
            this.m_eventTable});
            // 
            // m_eventTable
            // 
            this.m_eventTable.Columns.AddRange(new System.Data.DataColumn[] {
            this.dataColumn1,
            this.dataColumn2,
            this.dataColumn3,
            this.dataColumn4});
            this.m_eventTable.TableName = "EventData";
            // 
            // dataColumn1
            // 
            this.dataColumn1.AutoIncrement = true;
            this.dataColumn1.Caption = "Id";
            this.dataColumn1.ColumnName = "IdCol";
            this.dataColumn1.DataType = typeof(int);
            // 
            // dataColumn2
            // 
            this.dataColumn2.Caption = "EventId";
            this.dataColumn2.ColumnName = "EventId";
            // 
            // dataColumn3
            // 
            this.dataColumn3.Caption = "Event Time";
            this.dataColumn3.ColumnName = "EventTime";
            // 
            // dataColumn4
            // 
            this.dataColumn4.Caption = "EventData";
            this.dataColumn4.ColumnName = "EventData";
            // 
            // m_debugViewControl1
            // 
            this.m_debugViewControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_debugViewControl1.Location = new System.Drawing.Point(2, 0);
            this.m_debugViewControl1.Name = "m_debugViewControl1";
            this.m_debugViewControl1.Size = new System.Drawing.Size(752, 521);
            this.m_debugViewControl1.TabIndex = 0;
            // 
            // DebugView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(752, 521);
            this.Controls.Add(this.m_debugViewControl1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "DebugView";
            this.Text = "Comm Debug View";
            ((System.ComponentModel.ISupportInitialize)(this.eventDataBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_bindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_eventData)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_eventTable)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
	}
}
