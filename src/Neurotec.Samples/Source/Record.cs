namespace Neurotec.Samples.Source
{
	/// <summary>
	/// One row of the Templates table: its Id, the model's ID and the saved model. Checked marks
	/// the models that take part in recognition; new records are checked.
	/// </summary>
	public class Record
	{
		public Record(int id, string templateId, byte[] template)
		{
			Id = id;
			TemplateId = templateId;
			Template = template;
			Checked = true;
		}

		public int Id { get; private set; }

		public string TemplateId { get; private set; }

		public byte[] Template { get; private set; }

		public bool Checked { get; set; }
	}
}
